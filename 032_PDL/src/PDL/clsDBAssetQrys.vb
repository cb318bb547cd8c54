' Builds SQL Server SELECT statements from a two-column name/value parameter array, runs them on
' the caller's connection, and either fills a named table in the caller's DataSet and returns that
' table's row count, or returns a count. Every method reads sql_parameters the same way: rows with
' an empty value are skipped, and the remaining names become "column = 'value'" clauses with
' single quotes doubled, joined by " and ". The trailing " and " is then handed to
' ClsUtil.removeLastAndORInString. In all but the last method, a COUNT_ONLY row whose value equals
' 1 switches to counting through _clsDBGlobs.GetCountOnly. Select lists come from
' _clsDBGlobs.BuildSelectColumns, and a DataSet must be supplied whenever rows are loaded, because
' Fill and Tables are called on it.
Imports System.Data.SqlClient
Namespace PDL
Partial Public Class clsDBAssetQrys


    ''' <summary>
    ''' Loads character-type characteristic data for assets (num_or_chr = 'C') as a UNION of two
    ''' branches over the same joins. The first branch shows asset_chr_data.data_value as
    ''' display_value for types whose list_style is null. The second branch looks the value up in
    ''' ref_BelmeMex_NP_values for types whose list_style is 2. Both branches share one
    ''' where_condition and one column list, so the select lists line up for the UNION.
    ''' </summary>
    Public Function query_as_chr_data(ByVal sql_connection As SqlConnection, _
                                         ByVal sql_parameters(,) As Object, _
                                         ByVal return_columns(,) As Object, _
                                         Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim sql As String
        Dim where_condition As String = ""
        Dim columns As String
        Dim ctf As Integer
        Dim count_only As Boolean = False
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_adapter As New SqlClient.SqlDataAdapter


        Try
            ' Upper bound of the first dimension; each row is one name/value pair. If
            ' sql_parameters is Nothing this throws, and the catch passes the error on.
            Dim ub As Integer = sql_parameters.GetUpperBound(0)


            'build the where condition
            For ctf = 0 To ub
                ' The value is compared late-bound as Object, so pairs with an empty value add no
                ' clause at all.
                If sql_parameters(ctf, 1) <> "" Then
                    ' Matching ignores case and trailing spaces, but the clause below inserts the
                    ' name exactly as passed.
                    Select Case UCase(RTrim(sql_parameters(ctf, 0)))
                        Case "COUNT_ONLY"
                            ' Late-bound numeric comparison: 1 or "1" turns counting on, 0 keeps
                            ' loading, and non-numeric text such as "yes" raises an
                            ' InvalidCastException.
                            If sql_parameters(ctf, 1) = 1 Then
                                count_only = True
                            End If
                        ' These three names are qualified with the asset table. For example,
                        ' ("AS_TYPE_CODE", "P'1") adds "asset.AS_TYPE_CODE ='P''1' and ".
                        Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                            where_condition = where_condition & "asset." & sql_parameters(ctf, 0) & " ='" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                        Case "UUID"
                            ' UUID filters by the characteristic row's asset_UUID, which the join
                            ' ties to asset.UUID.
                            where_condition = where_condition & "asset_chr_data.asset_UUID = '" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                        Case Else
                            ' Any other name is taken as a column of asset_chr_data, so it must
                            ' exist there or the statement fails when it runs.
                            where_condition = where_condition & "asset_chr_data." & sql_parameters(ctf, 0) & " ='" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                    End Select
                End If
            Next

            'the count_only flag counts the rows of the record query instead of loading them
            where_condition = ClsUtil.removeLastAndORInString(where_condition)
            ' One column list serves both UNION branches, each of which puts display_value in
            ' front of it, so both branches have the same column count and order.
            columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

            ' First branch: characteristic rows joined to their data type, engineering unit, unit
            ' enumeration and reference unit, then to the asset and its group and ordering
            ' entries. The value stored in asset_chr_data is shown as it is.
            sql = "SELECT asset_chr_data.data_value AS display_value, " & columns & " FROM ref_belmemex_grp_as_nc_type " & _
                  " INNER JOIN ((asset_chr_data LEFT JOIN as_chr_dat_type ON (asset_chr_data.ac_db_site = as_chr_dat_type.ac_db_site) AND (asset_chr_data.ac_db_id = as_chr_dat_type.ac_db_id) AND (asset_chr_data.ac_type_code = as_chr_dat_type.ac_type_code)" & _
                  " LEFT JOIN eng_unit_type ON (asset_chr_data.eu_db_site = eng_unit_type.eu_db_site) AND (asset_chr_data.eu_db_id = eng_unit_type.eu_db_id) AND (asset_chr_data.eu_type_code = eng_unit_type.eu_type_code)" & _
                  " LEFT JOIN eng_unit_enum ON (eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site) AND (eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id) AND (eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code)" & _
                  " LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code )" & _
                  " INNER JOIN ref_belmemex_as_nc_type ON (asset_chr_data.ac_db_site = ref_belmemex_as_nc_type.anc_db_site) AND (asset_chr_data.ac_db_id = ref_belmemex_as_nc_type.anc_db_id)" & _
                  " AND (asset_chr_data.ac_type_code = ref_belmemex_as_nc_type.anc_type_code) INNER JOIN asset ON (asset_chr_data.asset_UUID = asset.UUID)  ) ON (ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id)" & _
                  " AND (ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code) AND (ref_belmemex_grp_as_nc_type.as_db_id = asset.as_db_id) AND (ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site)" & _
                " INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id " & _
                " left join ref_BelmeMex_asset_NP_chr_props on  " & _
                "   (asset_chr_data.eu_db_site = ref_BelmeMex_asset_NP_chr_props.eu_db_site) And (asset_chr_data.eu_db_id = ref_BelmeMex_asset_NP_chr_props.eu_db_id) And  " & _
                " (asset_chr_data.eu_type_code = ref_BelmeMex_asset_NP_chr_props.eu_type_code) And (asset_chr_data.ac_db_site = ref_BelmeMex_asset_NP_chr_props.ac_db_site) AND  " & _
                " (asset_chr_data.ac_db_id = ref_BelmeMex_asset_NP_chr_props.ac_db_id) AND (asset_chr_data.ac_type_code = ref_BelmeMex_asset_NP_chr_props.ac_type_code) and   " & _
                " (ref_BelmeMex_asset_NP_chr_props.belmemex_as_type_id = ref_BelmeMex_grp_as_nc_type.belmemex_as_type_id)  "
            ' The fixed filters are added only when at least one parameter produced a clause. With
            ' no clauses, this branch returns every joined row.
            If where_condition <> "" Then
                sql = sql & " where " & where_condition & " and asset_chr_data.rstat_type_code = 1 And ref_belmemex_as_nc_type.num_or_chr = 'C'  and ref_BelmeMex_as_nc_type.list_style is null"
            End If

            ' Second branch: the same joins plus a LEFT OUTER JOIN to ref_BelmeMex_NP_values.
            ' UNION also removes rows that are identical across the two branches.
            sql = sql & " UNION SELECT ref_BelmeMex_NP_values.np_value AS display_value, " & columns & " FROM ref_belmemex_grp_as_nc_type " & _
                                      " INNER JOIN ( (asset_chr_data " & _
                                      " LEFT JOIN as_chr_dat_type ON (asset_chr_data.ac_db_site = as_chr_dat_type.ac_db_site) AND (asset_chr_data.ac_db_id = as_chr_dat_type.ac_db_id) AND (asset_chr_data.ac_type_code = as_chr_dat_type.ac_type_code)" & _
                                      " LEFT JOIN eng_unit_type ON (asset_chr_data.eu_db_site = eng_unit_type.eu_db_site) AND (asset_chr_data.eu_db_id = eng_unit_type.eu_db_id) AND (asset_chr_data.eu_type_code = eng_unit_type.eu_type_code)" & _
                                      " LEFT JOIN eng_unit_enum ON (eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site) AND (eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id) AND (eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code)" & _
                                      " LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code )" & _
                                      " INNER JOIN ref_belmemex_as_nc_type ON (asset_chr_data.ac_db_site = ref_belmemex_as_nc_type.anc_db_site) AND (asset_chr_data.ac_db_id = ref_belmemex_as_nc_type.anc_db_id)" & _
                                      " AND (asset_chr_data.ac_type_code = ref_belmemex_as_nc_type.anc_type_code)" & _
                                      " INNER JOIN asset ON (asset_chr_data.asset_UUID = asset.UUID)  ) ON (ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id)" & _
                                      " AND (ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code) AND (ref_belmemex_grp_as_nc_type.as_db_id = asset.as_db_id)" & _
                                      " AND (ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site)" & _
                                      " INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id " & _
                                      " LEFT OUTER JOIN ref_BelmeMex_NP_values ON ref_BelmeMex_grp_as_nc_type.belmemex_np_ref_id = ref_BelmeMex_NP_values.np_list_id AND convert(nvarchar(100),asset_chr_data.data_value) = convert(nvarchar(100),ref_BelmeMex_NP_values.np_value_id) " & _
                                      " left join ref_BelmeMex_asset_NP_chr_props on  	(asset_chr_data.eu_db_site = ref_BelmeMex_asset_NP_chr_props.eu_db_site) AND (asset_chr_data.eu_db_id = ref_BelmeMex_asset_NP_chr_props.eu_db_id) AND 	(asset_chr_data.eu_type_code = ref_BelmeMex_asset_NP_chr_props.eu_type_code) " & _
                                      " and (asset_chr_data.ac_db_site = ref_BelmeMex_asset_NP_chr_props.ac_db_site) AND 	(asset_chr_data.ac_db_id = ref_BelmeMex_asset_NP_chr_props.ac_db_id) AND (asset_chr_data.ac_type_code = ref_BelmeMex_asset_NP_chr_props.ac_type_code) and  	(ref_BelmeMex_asset_NP_chr_props.belmemex_as_type_id = ref_BelmeMex_grp_as_nc_type.belmemex_as_type_id)  "
            ' This branch filters on list_style = 2 and num_or_chr, with no rstat_type_code
            ' filter. Like the first branch, it gets these filters only when parameters produced
            ' clauses.
            If where_condition <> "" Then
                sql = sql & " where " & where_condition & " And ref_belmemex_as_nc_type.num_or_chr = 'C'  AND ref_BelmeMex_as_nc_type.list_style = 2 "
            End If

            If count_only Then
                ' The whole UNION becomes a derived table, so the count is of the deduplicated
                ' combined rows. ORDER BY is left out here because SQL Server rejects ORDER BY
                ' inside a derived table without TOP.
                sql = "Select count(*) FROM (" & sql & ") counted_chr_data"
            Else
                ' Placed after the second branch, this ORDER BY sorts the combined result by group
                ' and then by the sequence within each group.
                sql = sql & " ORDER BY ref_belmemex_grp_as_nc_type.group_id, ref_belmemex_grp_as_nc_type.ordering_seq"
            End If


            If count_only Then
                ' In count mode the DataSet is not touched, so return_dataset may be Nothing.
                Return _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0)
            Else
                sql_command.CommandText = sql
                sql_command.Connection = sql_connection
                data_adapter.SelectCommand = sql_command
                ' Fill adds rows to an existing "as_chr_data" table instead of replacing them. The
                ' count returned below is the table's total, which includes any rows that were
                ' already there.
                data_adapter.Fill(return_dataset, "as_chr_data")
                Return return_dataset.Tables("as_chr_data").Rows.Count
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lists what hangs below segments: assets on a segment (type 'A', user_tag from
    ''' lc_user_as_tag) and child segments (type 'S', user_tag from segment.name), as one UNION of
    ''' entity and parent columns. Each parameter is applied to both asset_on_segment and
    ''' segment_child under the same column name, so a filter name must exist in both tables.
    ''' </summary>
    Public Function q_belmemex_as_and_sg_child_With_User_Tag(ByVal sql_connection As SqlConnection, _
                                            ByVal sql_parameters(,) As Object, _
                                            Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim sql_segment_child As String
        Dim sql_asset_on_segment As String
        Dim sql As String
        Dim ctf As Integer
        Dim count_only As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_adapter As New SqlClient.SqlDataAdapter
        Dim as_where_condition As String = ""
        Dim sg_where_condition As String = ""
        Dim segment_child_count As Integer
        Dim asset_on_segment_count As Integer
        Dim Err_ As Integer

        Try
            ' Concatinate conditions for asset_on_segment sql statement
            For ctf = 0 To UBound(sql_parameters, 1)
                ' Pairs with an empty value add no clause in either condition.
                If sql_parameters(ctf, 1) <> "" Then
                    If UCase(RTrim(sql_parameters(ctf, 0))) = "COUNT_ONLY" Then
                        ' Late-bound comparison, as in the other methods: 1 or "1" switches to
                        ' counting.
                        If sql_parameters(ctf, 1) = 1 Then
                            count_only = True
                        End If
                    Else
                        ' Both conditions are built from the same pair. For example,
                        ' ("segment_uuid", "x1") adds "asset_on_segment.segment_uuid = 'x1' and "
                        ' here and "segment_child.segment_uuid = 'x1' and " below.
                        as_where_condition = as_where_condition & "asset_on_segment." & sql_parameters(ctf, 0) & " = '" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                        sg_where_condition = sg_where_condition & "segment_child." & sql_parameters(ctf, 0) & " = '" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                    End If
                End If
            Next


            ' The two strings only ever grow together, so checking one of them is enough to trim
            ' both.
            If as_where_condition <> "" Then
                as_where_condition = ClsUtil.removeLastAndORInString(as_where_condition)
                sg_where_condition = ClsUtil.removeLastAndORInString(sg_where_condition)
            End If

            ' If the count_only flag was set to true then don't load the data.
            ' Otherwise, set table rows equal to the asset_and_sg_child records
            If Not count_only Then
                ' Child-segment branch. The LEFT JOIN keeps segments that have no segment_on_site
                ' row, with null site columns, and the same site_code fills both entity_site and
                ' parent_site.
                sql_segment_child = "Select segment_on_site.site_code AS entity_site, segment_child.child_segment_UUID AS entity_id, segment.name AS 'user_tag', segment_on_site.site_code AS parent_site, segment_child.segment_uuid AS parent_id, segment.user_tag_ident AS user_tag_ident, 'S' AS type, segment_type.name AS type_name " & _
                    "FROM segment INNER JOIN segment_child ON segment.segment_UUID = segment_child.child_segment_UUID INNER JOIN segment_type ON " & _
                    "segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id AND " & _
                    "segment.sg_type_code = segment_type.sg_type_code LEFT JOIN segment_on_site on segment.segment_UUID = segment_on_site.segment_UUID " & _
                    "WHERE (segment_child.rstat_type_code = 1) "

                ' Asset branch. The asset, asset_on_segment and segment_on_site joins are grouped
                ' and then joined to ref_BelmeMex_asset_type on the three type keys. Assets whose
                ' type has no reference row, or whose class is missing, are left out.
                sql_asset_on_segment = "SELECT  asset.asset_org_site AS entity_site, asset.UUID AS entity_id, asset.lc_user_as_tag AS 'user_tag', segment_on_site.site_code AS parent_site, asset_on_segment.segment_uuid AS parent_id, asset.user_tag_ident AS user_tag_ident, 'A' AS type, ref_BelmeMex_asset_class.belmemex_as_class_name AS type_name " & _
                    "FROM ref_BelmeMex_asset_type INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " & _
                    "INNER JOIN asset         INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID         LEFT JOIN " & _
                    "segment_on_site on segment_on_site.segment_UUID=asset_on_segment.segment_UUID ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND " & _
                    " ref_BelmeMex_asset_type.as_db_id = asset.as_db_id And" &
                    " ref_BelmeMex_asset_type.as_type_code =asset.as_type_code WHERE (asset_on_segment.rstat_type_code = 1) "

                If as_where_condition <> "" Then
                    ' Each branch's clauses follow its own WHERE through " and ". The ORDER BY
                    ' after the second branch applies to the combined rows.
                    sql = sql_asset_on_segment & " and " & as_where_condition & " Union " & sql_segment_child & " and " & sg_where_condition & " ORDER BY asset.user_tag_ident"
                Else
                    sql = sql_asset_on_segment & " Union " & sql_segment_child & " ORDER BY asset.user_tag_ident"
                End If
                sql_command.CommandText = sql
                sql_command.Connection = sql_connection
                data_adapter.SelectCommand = sql_command
                data_adapter.Fill(return_dataset, "as_and_sg_child")
                ' As with any Fill, rows add to an existing "as_and_sg_child" table, and the total
                ' count is returned.
                Return return_dataset.Tables("as_and_sg_child").Rows.Count
            Else
                ' If count only is true, then return the sum of segment_child and asset_on_segment record counts
                sql_segment_child = "Select count(*) from segment_child where rstat_type_code = 1"
                ' These counts read the two link tables alone, without the joins used when
                ' loading. The sum can therefore differ from the number of rows a load returns.
                sql_asset_on_segment = "Select count(*) from asset_on_segment where rstat_type_code = 1"
                If as_where_condition <> "" Then
                    sql_segment_child = sql_segment_child & " and " & sg_where_condition
                    sql_asset_on_segment = sql_asset_on_segment & " and " & as_where_condition
                End If
                segment_child_count = _clsDBGlobs.GetCountOnly(sql_connection, sql_segment_child, True, Err_)
                asset_on_segment_count = _clsDBGlobs.GetCountOnly(sql_connection, sql_asset_on_segment, True, Err_)
                ' Sum of the two separate counts, with no UNION deduplication. For example, 3
                ' active child segments and 5 active asset links return 8.
                Return segment_child_count + asset_on_segment_count
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same kind of asset-plus-child-segment listing, but keyed as child_site/child_id, with the
    ''' asset type keys and health level added. Parameter names are not qualified with a table,
    ''' apart from SEGMENT_SITE, so the one clause string is appended to both branches and each name
    ''' must resolve without ambiguity in both.
    ''' </summary>
    Public Function q_belmemex_as_and_sg_child(ByVal sql_connection As SqlConnection, _
                                          ByVal sql_parameters(,) As Object, _
                                          Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim sql_segment_child As String
        Dim sql_asset_on_segment As String
        Dim sql As String
        Dim ctf As Integer
        Dim count_only As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_adapter As New SqlClient.SqlDataAdapter
        Dim sql_child_where As String
        Dim segment_child_count As Integer
        Dim asset_on_segment_count As Integer
        Dim Err_ As Integer

        Try
            sql_child_where = ""

            ' Concatinate conditions for asset_on_segment sql statement
            For ctf = 0 To UBound(sql_parameters, 1)
                If sql_parameters(ctf, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(ctf, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(ctf, 1) = 1 Then
                                count_only = True
                            End If
                        Case "SEGMENT_SITE"
                            ' SEGMENT_SITE takes a comma-separated list. Quotes are removed, not
                            ' doubled, and spaces are kept. For example, "A,B'C" becomes
                            ' "segment_on_site.site_code in ('A','BC') and ", while "A, B" gives
                            ' 'A',' B'.
                            Dim segSite As String() = sql_parameters(ctf, 1).ToString().Split(",")
                            Dim segSiteMod As String = ""
                            For k = 0 To segSite.Length - 1
                                segSiteMod = segSiteMod & "'" & segSite(k).Replace("'", "") & "'"
                                If k < segSite.Length - 1 Then
                                    segSiteMod = segSiteMod & ","
                                End If
                            Next
                            sql_child_where = sql_child_where & "segment_on_site.site_code in (" & segSiteMod & ") and "
                        Case Else
                            ' The name goes in as passed, with no table prefix, so it must be a
                            ' column that SQL Server can resolve from the joined tables of each
                            ' branch.
                            sql_child_where = sql_child_where & sql_parameters(ctf, 0) & " ='" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                    End Select
                End If
            Next

            ' If the count_only flag was set to true then don't load the data.
            ' Otherwise, set table rows equal to the asset_and_sg_child records
            If Not count_only Then
                ' child_id is converted to nvarchar(36) in both branches, so the UNION combines
                ' two text columns of the same type.
                sql_asset_on_segment = "SELECT  asset.asset_org_site AS child_site, convert(nvarchar(36), asset.UUID) as  child_id, " &
                    "asset.as_db_site AS as_db_site, asset.as_db_id AS as_db_id, asset.as_type_code AS as_type_code, asset.lc_health_level_id AS lc_health_level_id, " &
                    "segment_on_site.site_code AS parent_site, asset_on_segment.segment_uuid AS parent_uuid, " &
                    "asset.user_tag_ident AS user_tag_ident, 'A' AS type, ref_BelmeMex_asset_class.belmemex_as_class_name AS type_name " &
                    "FROM ref_BelmeMex_asset_type INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " &
                    "INNER JOIN asset 	    INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID      " &
                    "LEFT JOIN segment_on_site ON asset_on_segment.segment_UUID = segment_on_site.segment_UUID ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND " &
                    "ref_BelmeMex_asset_type.as_db_id = asset.as_db_id And ref_BelmeMex_asset_type.as_type_code = asset.as_type_code WHERE (asset_on_segment.rstat_type_code = 1) "

                ' The empty-string columns hold the places of the asset-only fields, so this
                ' branch matches the asset branch column for column, as UNION requires.
                sql_segment_child = "Select segment_on_site.site_code AS child_site, convert(nvarchar(36), segment_child.child_segment_uuid) as  child_id, " &
                    "'' AS as_db_site,'' AS as_db_id,'' AS as_type_code, '' AS lc_health_level_id, segment_on_site.site_code AS parent_site, " &
                    "segment_child.segment_uuid AS parent_uuid, segment.user_tag_ident AS user_tag_ident, 'S' AS type, segment_type.name AS type_name " &
                    "FROM segment INNER JOIN segment_child ON segment.segment_uuid = segment_child.child_segment_uuid INNER JOIN segment_type ON " &
                    "segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id AND " &
                    "segment.sg_type_code = segment_type.sg_type_code LEFT JOIN segment_on_site on segment_on_site.segment_UUID=segment.segment_UUID " &
                    "WHERE (segment_child.rstat_type_code = 1) "

                If sql_child_where <> "" Then
                    ' Trimmed once here; the same string then filters both branches.
                    sql_child_where = ClsUtil.removeLastAndORInString(sql_child_where)
                    sql = sql_asset_on_segment & " and " & sql_child_where & " Union " & sql_segment_child & " and " & sql_child_where & " ORDER BY asset.user_tag_ident"
                Else
                    sql = sql_asset_on_segment & " Union " & sql_segment_child & " ORDER BY asset.user_tag_ident"
                End If
                sql_command.CommandText = sql
                sql_command.Connection = sql_connection
                data_adapter.SelectCommand = sql_command
                data_adapter.Fill(return_dataset, "as_and_sg_child")
                ' Rows add to any existing "as_and_sg_child" table, and the returned count is the
                ' table's total.
                Return return_dataset.Tables("as_and_sg_child").Rows.Count
            Else
                ' If count only is true, then return the sum of segment_child and asset_on_segment record counts
                sql_segment_child = "Select count(*) from segment_child where rstat_type_code = 1"
                sql_asset_on_segment = "Select count(*) from asset_on_segment where rstat_type_code = 1"
                If sql_child_where <> "" Then
                    ' Only this block trims the string, so the clause is cleaned whichever path
                    ' runs.
                    sql_child_where = ClsUtil.removeLastAndORInString(sql_child_where)
                    sql_segment_child = sql_segment_child & " and " & sql_child_where
                    sql_asset_on_segment = sql_asset_on_segment & " and " & sql_child_where
                End If
                segment_child_count = _clsDBGlobs.GetCountOnly(sql_connection, sql_segment_child, True, Err_)
                asset_on_segment_count = _clsDBGlobs.GetCountOnly(sql_connection, sql_asset_on_segment, True, Err_)
                ' Two independent counts added together, as in
                ' q_belmemex_as_and_sg_child_With_User_Tag.
                Return segment_child_count + asset_on_segment_count
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lists asset types joined to their class. Every filter is qualified with
    ''' ref_BelmeMex_asset_type. There is no Try block, so database errors reach the caller
    ''' directly.
    ''' </summary>
    Public Function q_belmemex_as_type_list(ByVal sql_connection As SqlConnection, _
                                  ByVal sql_parameters(,) As Object, _
                                  ByVal return_columns(,) As Object, _
                                  Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        'this returns the asset type class attribues for resulting record.
        'Data is loaded into the asset_type_list table of the dataset.

        Dim sql As String
        Dim where_condition As String = ""
        Dim columns As String
        Dim ctf As Integer
        Dim Err_ As Integer
        Dim count As Integer
        Dim count_only As Boolean
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_adapter As New SqlClient.SqlDataAdapter
        ' UBound on dimension 1 is the same first-dimension bound that GetUpperBound(0) gives.
        Dim ub As Integer = UBound(sql_parameters, 1)

        'build the where condition
        For ctf = 0 To ub
            If sql_parameters(ctf, 1) <> "" Then
                If UCase(RTrim(sql_parameters(ctf, 0))) = "COUNT_ONLY" Then
                    If sql_parameters(ctf, 1) = 1 Then
                        count_only = True
                    End If
                Else
                    ' For example, ("belmemex_as_class_id", "4") adds
                    ' "ref_BelmeMex_asset_type.belmemex_as_class_id = '4' and ".
                    where_condition = where_condition & "ref_BelmeMex_asset_type." & sql_parameters(ctf, 0) & " = '" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                End If
            End If
        Next

        columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        sql = "SELECT " & columns & " FROM ref_belmemex_asset_type INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id "
        If where_condition <> "" Then
            sql = sql & " where " & ClsUtil.removeLastAndORInString(where_condition)
        End If
        'if the count_only flag was set to true then don't load the data
        If count_only Then
            ' The statement is counted before ORDER BY is appended, so the count runs on the
            ' unordered query.
            count = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, Err_)
            Return count
        Else
            ' Sorting by type name is applied only when rows are loaded.
            sql = sql & " order by ref_belmemex_asset_type.belmemex_as_type_name"
            sql_command.CommandText = sql
            sql_command.Connection = sql_connection
            data_adapter.SelectCommand = sql_command
            data_adapter.Fill(return_dataset, "asset_type_list")
            Return return_dataset.Tables("asset_type_list").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Loads entries from ref_belmemex_NP_values. COUNT_ONLY rows are skipped rather than acted on,
    ''' so this method always fills the DataSet and never counts.
    ''' </summary>
    Public Function q_belmemex_np_value_list(ByVal sql_connection As SqlConnection, _
                               ByVal sql_parameters(,) As Object, _
                               ByVal return_columns(,) As Object, _
                               Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer


        Dim sql As String
        Dim where_condition As String = ""
        Dim columns As String
        Dim ctf As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim data_adapter As New SqlClient.SqlDataAdapter

        'build the where condition
        For ctf = 0 To UBound(sql_parameters, 1)
            ' The name is tested before the value, so a COUNT_ONLY row is dropped whatever its
            ' value.
            If UCase(RTrim(sql_parameters(ctf, 0))) <> "COUNT_ONLY" Then
                If sql_parameters(ctf, 1) <> "" Then
                    ' For example, ("np_list_id", "7") adds "ref_belmemex_NP_values.np_list_id='7'
                    ' and ".
                    where_condition = where_condition & "ref_belmemex_NP_values." & sql_parameters(ctf, 0) & "='" & Replace(sql_parameters(ctf, 1) & "", "'", "''") & "' and "
                End If
            End If
        Next
        columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        sql = "SELECT " & columns & " FROM ref_belmemex_NP_values "
        If where_condition <> "" Then
            sql = sql & " where " & ClsUtil.removeLastAndORInString(where_condition)
        End If
        ' ordering_seq is unqualified; with only one table in FROM it refers to
        ' ref_belmemex_NP_values.
        sql = sql & " order by ordering_seq"
        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        data_adapter.Fill(return_dataset, "np_value_list")
        ' Rows add to any existing "np_value_list" table, and the total row count is returned.
        Return return_dataset.Tables("np_value_list").Rows.Count

    End Function


End Class
End Namespace

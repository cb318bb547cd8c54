' Builds and runs SQL Server queries over assets, their segment and site links, and their numeric
' and character readings, filling a DataSet the caller passes in and returning a row count. Most
' functions first scan sql_parameters, a two-column array of name and value rows, turning
' recognised names into flags or quoted equality filters. They then assemble a SELECT whose column
' list comes from return_columns through BuildSelectColumns. COUNT_ONLY hands the finished text to
' GetCountOnly instead of filling rows, and STRUCTURE_ONLY, where supported, fills columns with no
' rows. The reading and inventory queries take their asset filter from the asset_UUID column of
' the first table of a DataSet the caller supplies. Values are placed in the SQL text with single
' quotes doubled, not sent as command parameters.
Imports System.Data.SqlClient
Imports Util

Namespace PDL
Partial Public Class clsDBAssetQrys


    ''' <summary>
    ''' Lists assets filtered by lc_aa_tmp_id and by any other asset column named in sql_parameters,
    ''' and returns either a count or the number of rows filled into the "asset" table.
    ''' </summary>
    Public Function q_belmemex_asset_list_by_user_aa_id(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql As String
        Dim string_sql As String = ""
        Dim row As Integer
        Dim count As Integer
        Dim sql_parameter_count As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim sql_parameter As String

        Try

            ' GetUpperBound(0) is the last row index, so an array with three parameter rows gives
            ' 2 and the loop visits rows 0, 1 and 2.
            sql_parameter_count = sql_parameters.GetUpperBound(0)

            For row = 0 To sql_parameter_count

                ' A row whose value is empty is skipped entirely, flags included, so callers can
                ' leave unused slots in the array.
                If sql_parameters(row, 1) <> "" Then

                    ' Names are upper-cased and right-trimmed before matching, so "count_only "
                    ' selects the same case as "COUNT_ONLY".
                    sql_parameter = UCase(RTrim(sql_parameters(row, 0)))

                    Select Case sql_parameter

                        Case "COUNT_ONLY"

                            ' Only a value equal to 1 sets the flag; any other non-empty value
                            ' leaves it False.
                            If sql_parameters(row, 1) = 1 Then count_only = True

                        Case "STRUCTURE_ONLY"

                            If sql_parameters(row, 1) = 1 Then structure_only = True


                        Case "USER_G_AA_ID"

                            ' USER_G_AA_ID does not match a column of the same name. It filters
                            ' asset.lc_aa_tmp_id, and a value such as O'Neil becomes 'O''Neil' in
                            ' the text.
                            string_sql = string_sql & "asset.lc_aa_tmp_id = '" & Replace(sql_parameters(row, 1) & "", "'", "''") & "' and "

                        Case Else

                            ' Any other name is treated as an asset column. It is trimmed and
                            ' wrapped by QuoteIdentifier, so a name "site code" with value x gives
                            ' "asset.[site code]='x' and ".
                            string_sql = string_sql & "asset." & New SqlCommandBuilder().QuoteIdentifier(Trim(sql_parameters(row, 0) & "")) & "='" & Replace(sql_parameters(row, 1) & "", "'", "''") & "' and "

                    End Select

                End If

            Next row

            ' The count text reads asset alone, without the joins of the row query. The filters
            ' built above refer only to asset columns, so the same where clause fits both forms.
            If count_only = True Then

                sql = "Select count(*) from asset"

            Else 'If count_only = True

                'Start Filling declaration

                sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & _
                " FROM asset " & _
                    "left join asset_on_segment " & _
                    "on asset.UUID = asset_on_segment.asset_UUID " & _
                        "left join segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid " & _
                        "inner join site on asset.asset_org_site=site.site_code " & _
                        "inner join ref_BelmeMex_asset_type " & _
                            "ON ref_BelmeMex_asset_type.as_type_code=asset.as_type_code "

            End If

            ' A where clause is added only when at least one filter was collected. Each filter
            ' ends in " and ", and the text is passed through removeLastAndORInString before it is
            ' appended.
            If string_sql <> "" Then sql = sql & " where " & ClsUtil.removeLastAndORInString(string_sql)

            If count_only = True Then

                ' The count is returned here, before STRUCTURE_ONLY is looked at, so COUNT_ONLY
                ' takes precedence when both flags are set.
                count = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0L)

                Return count

            End If

            If structure_only = True Then
                ' The condition 1 = 2 matches no row, so Fill creates the table's columns with
                ' zero rows. It continues an existing where clause with "and", or opens one.
                If string_sql <> "" Then sql = sql & " and 1 = 2" Else sql = sql & " where 1 = 2"
            End If

            sql_command.CommandText = sql

            sql_command.Connection = sql_connection

            sql_adapter.SelectCommand = sql_command


            ' Fill writes into a table named "asset" in return_dataset, so callers must pass a
            ' DataSet even though the parameter is optional.
            sql_adapter.Fill(return_dataset, "asset")

            ' The count is read from the first table in return_dataset. That is the "asset" table
            ' when the caller passes an empty DataSet.
            Return return_dataset.Tables(0).Rows.Count

        Catch ex As Exception

            ' Any failure from building or running the query goes to the caller.
            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' Fetches numeric readings for every asset in asset_list_dataset. When nc_type_dataset has
    ''' rows, the readings are also limited to those nc types. Both datasets must be supplied with
    ''' at least one table. Any exception is passed on to the caller.
    ''' </summary>
    Public Function q_belmemex_as_asset_num_data(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal asset_list_dataset As DataSet = Nothing, _
                              Optional ByVal nc_type_dataset As DataSet = Nothing, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        '**************************************************************************************************
        '   Contract: q_belmemex_as_asset_num_data
        '           Description : Fetch asset_num_data based on asset in list ( which has information like IP address, facilty, nc_type, 
        '                        For asset_number values
        '           Parent_Tables (one-to-many): 
        '           Child_Tables (many-to-one): 
        '**************************************************************************************************


        Dim sql As String
        Dim row As Integer
        Dim count As Integer
        Dim sql_parameter_count As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim count_only As Boolean
        Dim string_as As String
        Dim nc_or_string As String = ""

        Try

            ' Only COUNT_ONLY is recognised in this scan. Every other name is ignored, so all
            ' filtering comes from the two datasets.
            sql_parameter_count = sql_parameters.GetUpperBound(0)

            For row = 0 To sql_parameter_count

                If sql_parameters(row, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(row, 0)))
                        Case "COUNT_ONLY" : If sql_parameters(row, 1) = 1 Then count_only = True
                    End Select
                End If
            Next row

            ' The IN list is built once and then repeated inside each asset term below.
            If nc_type_dataset.Tables(0).Rows.Count > 0 Then

                ' The ids are joined without quotes, so they must be numeric. With ids 3 and 7
                ' this becomes "ref_belmemex_as_nc_type.belmemex_as_nc_type_id IN (3, 7)".
                nc_or_string = "ref_belmemex_as_nc_type.belmemex_as_nc_type_id IN ("

                For row = 0 To nc_type_dataset.Tables(0).Rows.Count - 1
                    nc_or_string = nc_or_string & nc_type_dataset.Tables(0).Rows(row).Item("belmemex_as_nc_type_id") & ", "
                Next row
                ' removeLastComma drops the trailing separator left by the loop before the list is
                ' closed.
                nc_or_string = ClsUtil.removeLastComma(nc_or_string) & ")"
            End If

            ' Each asset adds one parenthesised term ending in " or ". With assets u1 and u2 and
            ' no nc types, the result is "((asset.UUID = 'u1' ) or (asset.UUID = 'u2' ))".
            string_as = "("
            'loop through asset list
            For row = 0 To asset_list_dataset.Tables(0).Rows.Count - 1

                string_as = string_as & "(asset.UUID = '" & Replace(asset_list_dataset.Tables(0).Rows(row).Item("asset_UUID").ToString, "'", "''") & "' "

                ' The same nc condition is repeated in every asset term, which has the same effect
                ' as applying it once to the whole chain.
                If nc_type_dataset.Tables(0).Rows.Count > 0 Then
                    string_as = string_as & " and " & nc_or_string & ") or "
                Else
                    string_as = string_as & ") or "
                End If
            Next row
            ' The outer parentheses make the OR chain group as one condition before the "And
            ' num_or_chr" test is appended after it.
            string_as = ClsUtil.removeLastAndORInString(string_as) & ")"

            ' In the row query, the joins through asset are nested before the outer ON that links
            ' ref_belmemex_grp_as_nc_type. That ON matches on nc type, asset type, db id and db
            ' site, so a reading appears once for each group its nc type belongs to.
            If count_only = True Then

                ' The count form keeps the same FROM and WHERE as the row form, so it counts the
                ' rows a fill would return.
                sql = "Select count(*) FROM "


            Else 'If count_only = True

                'Start Filling declaration

                sql = "SELECT asset_num_data.data_value as display_value, " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM "

            End If

            ' The left joins to the type and unit tables keep readings that have no unit
            ' definition. The inner join to ref_belmemex_as_nc_type drops readings whose
            ' three-part key (site, db id, type code) is not registered there. A unit with several
            ' eng_unit_enum rows repeats its reading once per row.
            sql = sql & "ref_belmemex_grp_as_nc_type INNER JOIN asset_num_data " & _
    " LEFT JOIN as_num_dat_type ON asset_num_data.an_db_site = as_num_dat_type.an_db_site " & _
    "AND asset_num_data.an_db_id =as_num_dat_type.an_db_id " & _
    "AND asset_num_data.an_type_code = as_num_dat_type.an_type_code " & _
    " LEFT JOIN eng_unit_type ON asset_num_data.eu_db_site = eng_unit_type.eu_db_site " & _
    "AND asset_num_data.eu_db_id = eng_unit_type.eu_db_id " & _
    "AND asset_num_data.eu_type_code = eng_unit_type.eu_type_code " & _
    " LEFT JOIN eng_unit_enum ON eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site " & _
    "AND eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id " & _
    "AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code  " & _
    " LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code " & _
    " INNER JOIN ref_belmemex_as_nc_type ON  asset_num_data.an_db_site = ref_belmemex_as_nc_type.anc_db_site " & _
    "AND asset_num_data.an_db_id = ref_belmemex_as_nc_type.anc_db_id " & _
    "AND asset_num_data.an_type_code = ref_belmemex_as_nc_type.anc_type_code " & _
    "  INNER JOIN asset ON asset_num_data.asset_UUID = asset.UUID  ON ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id " & _
    "AND ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code AND ref_belmemex_grp_as_nc_type.as_db_id = asset.as_db_id " & _
    "AND ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site INNER JOIN" & _
   " ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id "

            ' num_or_chr = 'N' keeps only nc types flagged as numeric. string_as supplies its own
            ' parentheses, so its ORs cannot absorb this condition.
            sql = sql & " where " & string_as & " And ref_belmemex_as_nc_type.num_or_chr = 'N' "

            If count_only = True Then

                ' The count path skips the ORDER BY and returns the value from GetCountOnly.
                count = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0L)

            Else

                'order by clause
                sql = sql & "ORDER BY asset_num_data.asset_org_site, asset_num_data.asset_UUID, ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id, " & _
                " ref_BelmeMex_grp_as_nc_type.group_id, ref_BelmeMex_grp_as_nc_type.ordering_seq"

                ' The ORDER BY just appended sorts by site, asset, nc type, group and
                ' ordering_seq, so each asset's readings arrive together in group order.
                sql_command.CommandText = sql

                sql_command.Connection = sql_connection

                sql_adapter.SelectCommand = sql_command


                ' Rows go into "as_num_data", and the count below reads that table by name, so
                ' other tables already in return_dataset do not affect it.
                sql_adapter.Fill(return_dataset, "as_num_data")

                count = return_dataset.Tables("as_num_data").Rows.Count
            End If
        Catch ex As Exception

            ' Rethrows the caught exception to the caller.
            Throw

        End Try
        ' Both branches set count, so this returns either the server's count or the filled row
        ' count.
        Return count

    End Function

    ''' <summary>
    ''' Character-data twin of q_belmemex_as_asset_num_data. The inputs, the filter shape and the
    ''' return rules are the same, but rows come from asset_chr_data and only nc types flagged 'C'
    ''' are kept.
    ''' </summary>
    Public Function q_belmemex_as_asset_chr_data(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal assets_list_dataset As DataSet = Nothing, _
                              Optional ByVal nc_type_dataset As DataSet = Nothing, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        '**************************************************************************************************
        '   Contract: q_belmemex_as_asset_chr_data
        '           Description : Fetch asset_chr_data based on assets in list( which has information like IP address, facilty, nc_type, 
        '                        Show name_value for name_values
        '           Parent_Tables (one-to-many): 
        '           Child_Tables (many-to-one): 
        '**************************************************************************************************


        Dim sql As String
        Dim row As Integer
        Dim count As Integer
        Dim sql_parameter_count As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim count_only As Boolean
        Dim string_aa As String
        Dim nc_or_string As String = ""

        Try

            ' As in the numeric version, COUNT_ONLY is the only recognised name.
            sql_parameter_count = sql_parameters.GetUpperBound(0)

            For row = 0 To sql_parameter_count

                If sql_parameters(row, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(row, 0)))
                        Case "COUNT_ONLY" : If sql_parameters(row, 1) = 1 Then count_only = True
                    End Select
                End If
            Next row

            ' The ids are joined unquoted into an IN list, which is reused in every asset term.
            If nc_type_dataset.Tables(0).Rows.Count > 0 Then

                nc_or_string = "ref_belmemex_as_nc_type.belmemex_as_nc_type_id IN ("

                For row = 0 To nc_type_dataset.Tables(0).Rows.Count - 1
                    nc_or_string = nc_or_string & nc_type_dataset.Tables(0).Rows(row).Item("belmemex_as_nc_type_id") & ", "
                Next row
                nc_or_string = ClsUtil.removeLastComma(nc_or_string) & ")"
            End If

            ' The terms take the form "(asset.UUID = 'x'  and <IN list>) or ", one per row of
            ' assets_list_dataset.
            string_aa = "("
            'loop through asset list
            For row = 0 To assets_list_dataset.Tables(0).Rows.Count - 1

                string_aa = string_aa & "(asset.UUID = '" & Replace(assets_list_dataset.Tables(0).Rows(row).Item("asset_UUID").ToString, "'", "''") & "' "

                If nc_type_dataset.Tables(0).Rows.Count > 0 Then
                    string_aa = string_aa & " and " & nc_or_string & ") or "
                Else
                    string_aa = string_aa & ") or "
                End If
            Next row
            ' The closing parenthesis wraps the OR chain before the 'C' condition is appended.
            If string_aa <> "" Then string_aa = ClsUtil.removeLastAndORInString(string_aa) & ")"

            If count_only = True Then

                sql = "Select count(*) FROM "

            Else 'If count_only = True

                'Start Filling declaration

                sql = "SELECT asset_chr_data.data_value as display_value, " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM "

            End If

            ' A plain JOIN is an inner join in SQL Server. As in the numeric query, the joins
            ' through asset are nested inside the outer ON that links ref_belmemex_grp_as_nc_type.
            sql = sql & "ref_belmemex_grp_as_nc_type JOIN" & _
                    " asset_chr_data  LEFT JOIN as_chr_dat_type ON  asset_chr_data.ac_db_site = as_chr_dat_type.ac_db_site " & _
                     " AND  asset_chr_data.ac_db_id =as_chr_dat_type.ac_db_id " & _
                     " AND  asset_chr_data.ac_type_code = as_chr_dat_type.ac_type_code " & _
                     "  LEFT JOIN eng_unit_type ON  asset_chr_data.eu_db_site = eng_unit_type.eu_db_site  AND " & _
                     " asset_chr_data.eu_db_id = eng_unit_type.eu_db_id  AND  asset_chr_data.eu_type_code =eng_unit_type.eu_type_code   " & _
                     "LEFT JOIN eng_unit_enum ON  eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site" & _
                     "  AND  eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id " & _
                     " AND  eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code " & _
                     " LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code   " & _
                     "INNER JOIN ref_belmemex_as_nc_type ON  asset_chr_data.ac_db_site = ref_belmemex_as_nc_type.anc_db_site " & _
                     " AND  asset_chr_data.ac_db_id =ref_belmemex_as_nc_type.anc_db_id " & _
                     " AND  asset_chr_data.ac_type_code = ref_belmemex_as_nc_type.anc_type_code " & _
                     "  INNER JOIN asset ON  asset_chr_data.asset_UUID = asset.UUID  ON  ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = " & _
                     "ref_belmemex_as_nc_type.belmemex_as_nc_type_id" & _
                    " AND  ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code " & _
                     " AND  ref_belmemex_grp_as_nc_type.as_db_id = asset.as_db_id " & _
                     " AND  ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site" & _
                    " INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id "

            ' num_or_chr = 'C' keeps only character nc types, mirroring the 'N' filter of the
            ' numeric query.
            sql = sql & " where " & string_aa & " And ref_belmemex_as_nc_type.num_or_chr = 'C' "

            If count_only = True Then

                ' The count is taken before any ORDER BY is added.
                count = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0L)

            Else
                'order by clause
                sql = sql & " ORDER BY asset_chr_data.asset_org_site, asset_chr_data.asset_UUID, ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id, " & _
                " ref_BelmeMex_grp_as_nc_type.group_id, ref_BelmeMex_grp_as_nc_type.ordering_seq"


                ' The sort order matches the numeric query, by site, asset, nc type, group and
                ' ordering_seq.
                sql_command.CommandText = sql

                sql_command.Connection = sql_connection

                sql_adapter.SelectCommand = sql_command


                ' The rows go into "as_chr_data", and the count is read from that table by name.
                sql_adapter.Fill(return_dataset, "as_chr_data")

                count = return_dataset.Tables("as_chr_data").Rows.Count
            End If
        Catch ex As Exception

            Throw

        End Try
        Return count

    End Function

    ''' <summary>
    ''' Fills "q_belmemex_asset_inventory" with distinct rows for the listed assets. An asset
    ''' appears only if it has four specific numeric readings, each joined through its own alias of
    ''' asset_num_data. The where clause is built only from asset_list_dataset, and there is no Try
    ''' block, so errors reach the caller directly.
    ''' </summary>
    Public Function q_belmemex_asset_inventory(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal asset_list_dataset As DataSet = Nothing, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        '**************************************************************************************************
        '   Contract: q_belmemex_asset_inventory
        '           Description : Fetches asset inventory information from assets
        '           Parent_Tables (one-to-many): 
        '           Child_Tables (many-to-one): 
        'Which belmemex_as_nc point values should be in the query?
        '1. Revel or m2de
        '       Segment_type
        '       Lower or upper
        '       Build of materials
        '           Asset size
        '           Board Type
        '           Remote Access
        '2. FBG (91, 94, 97)-- one or the other
        '           96 location linear
        '           97  Direction cosine
        'THREE FIELDS USED IN PICK LIST, SOME USE ALL THREE
        '       1.Asset_UUID (when all of them)
        '       2.Asset_ID
        '       3.Asset_Name
        '**************************************************************************************************

        Dim sql As String

        Dim row As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim asset_string As String

        'Put together where clause
        asset_string = "("
        'loop through asset list
        For row = 0 To asset_list_dataset.Tables(0).Rows.Count - 1

            ' The asset is matched through asset_on_segment.asset_UUID. The inner join on
            ' asset.UUID makes this equal to filtering on asset.UUID.
            asset_string = asset_string & "((asset_on_segment.asset_UUID = '" & Replace(asset_list_dataset.Tables(0).Rows(row).Item("asset_UUID").ToString, "'", "''") & "' ) and "

            ' A belmemex_as_type_id of 4 or 8 requires code 5 on the fourth reading, and every
            ' other type requires 123. For example, a type 8 row ends "...
            ' (asset_num_data_3.an_type_code = 5) )".
            Select Case asset_list_dataset.Tables(0).Rows(row).Item("belmemex_as_type_id")
                Case "4", "8" : asset_string = asset_string & "(asset_num_data.an_type_code = 98) AND (asset_num_data_1.an_type_code = 96) AND (asset_num_data_2.an_type_code = 115) AND (asset_num_data_3.an_type_code = 5) )"
                Case Else : asset_string = asset_string & "(asset_num_data.an_type_code = 98) AND (asset_num_data_1.an_type_code = 96) AND (asset_num_data_2.an_type_code = 115) AND (asset_num_data_3.an_type_code = 123) )"
            End Select
            ' Each asset term is followed by " or ", and the last one is removed after the loop.
            asset_string = asset_string & " or "


        Next row
        ' The outer parentheses hold the whole OR chain of asset terms.
        asset_string = ClsUtil.removeLastAndORInString(asset_string) & ")"

        ' The four asset_num_data aliases, each paired with its own nc type and group alias, can
        ' multiply rows when an nc type belongs to several groups. DISTINCT collapses identical
        ' results. All joins are inner, so an asset lacking any of the four readings, a segment, a
        ' site link, a health level or a registered type yields no row.
        sql = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " " & _
            "FROM ref_BelmeMex_as_nc_type INNER JOIN " & _
            "ref_BelmeMex_grp_as_nc_type ON " & _
            "ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = " & _
            "ref_BelmeMex_grp_as_nc_type.belmemex_as_nc_type_id " & _
            "INNER JOIN health_level_type " & _
            "     INNER JOIN asset " & _
            "         INNER JOIN asset_num_data ON asset.UUID = asset_num_data.asset_UUID " & _
            "         INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " & _
            "         INNER JOIN segment ON asset_on_segment.segment_uuid = segment.segment_uuid " & _
            "         INNER JOIN segment_on_site ON asset_on_segment.segment_uuid = segment_on_site.segment_uuid " & _
            "     ON health_level_type.health_lev_type_code=asset.lc_health_level_id " & _
            "     INNER JOIN ref_BelmeMex_asset_type " & _
            "         INNER JOIN ref_BelmeMex_asset_class ON " & _
            "ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " & _
            "     ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND " & _
            "asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND " & _
            "asset.as_type_code = ref_BelmeMex_asset_type.as_type_code ON " & _
            "ref_BelmeMex_as_nc_type.anc_db_site= asset_num_data.an_db_site AND " & _
            "ref_BelmeMex_as_nc_type.anc_db_id = asset_num_data.an_db_id AND " & _
            "ref_BelmeMex_as_nc_type.anc_type_code = " & _
            "asset_num_data.an_type_code  " & _
            "INNER JOIN asset_num_data asset_num_data_1 ON " & _
            "asset.UUID = asset_num_data_1.asset_UUID INNER JOIN " & _
            "ref_BelmeMex_as_nc_type ref_BelmeMex_as_nc_type_1 ON " & _
            "asset_num_data_1.an_db_site = ref_BelmeMex_as_nc_type_1.anc_db_site AND " & _
            "         asset_num_data_1.an_db_id = ref_BelmeMex_as_nc_type_1.anc_db_id AND " & _
            "asset_num_data_1.an_type_code = " & _
            "ref_BelmeMex_as_nc_type_1.anc_type_code INNER JOIN " & _
            "ref_BelmeMex_grp_as_nc_type ref_BelmeMex_grp_as_nc_type_1 ON " & _
            "ref_BelmeMex_as_nc_type_1.belmemex_as_nc_type_id = " & _
            "ref_BelmeMex_grp_as_nc_type_1.belmemex_as_nc_type_id INNER JOIN " & _
            "asset_num_data asset_num_data_2 ON asset.UUID = " & _
            "asset_num_data_2.asset_UUID INNER JOIN ref_BelmeMex_as_nc_type ref_BelmeMex_as_nc_type_2 " & _
            "ON asset_num_data_2.an_db_site = ref_BelmeMex_as_nc_type_2.anc_db_site AND " & _
            "asset_num_data_2.an_db_id = ref_BelmeMex_as_nc_type_2.anc_db_id AND " & _
            "         asset_num_data_2.an_type_code = " & _
            "ref_BelmeMex_as_nc_type_2.anc_type_code INNER JOIN ref_BelmeMex_grp_as_nc_type " & _
            "ref_BelmeMex_grp_as_nc_type_2 ON " & _
            "ref_BelmeMex_as_nc_type_2.belmemex_as_nc_type_id = " & _
            "ref_BelmeMex_grp_as_nc_type_2.belmemex_as_nc_type_id " & _
            "INNER JOIN asset_num_data asset_num_data_3 ON asset.UUID = asset_num_data_3.asset_UUID " & _
            "INNER JOIN ref_BelmeMex_as_nc_type ref_BelmeMex_as_nc_type_3 ON asset_num_data_3.an_db_site = " & _
            "     ref_BelmeMex_as_nc_type_3.anc_db_site AND " & _
            "asset_num_data_3.an_db_id = ref_BelmeMex_as_nc_type_3.anc_db_id AND " & _
            "     asset_num_data_3.an_type_code = ref_BelmeMex_as_nc_type_3.anc_type_code " & _
            "INNER JOIN ref_BelmeMex_grp_as_nc_type ref_BelmeMex_grp_as_nc_type_3 ON " & _
            "ref_BelmeMex_as_nc_type_3.belmemex_as_nc_type_id = ref_BelmeMex_grp_as_nc_type_3.belmemex_as_nc_type_id " & _
            "where " & asset_string

        ' The finished text runs on the caller's connection through the adapter below.
        sql_command.CommandText = sql

        sql_command.Connection = sql_connection

        sql_adapter.SelectCommand = sql_command


        ' Rows go into "q_belmemex_asset_inventory", and the count below reads that table by name.
        sql_adapter.Fill(return_dataset, "q_belmemex_asset_inventory")

        ' The count is read by table name, so it covers only this query's rows.
        Return return_dataset.Tables("q_belmemex_asset_inventory").Rows.Count

    End Function

    ''' <summary>
    ''' Lists nc types from ref_BelmeMex_as_nc_type, ordered by belmemex_point_name.
    ''' </summary>
    Public Function q_belmemex_as_nc_type_list(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        '**************************************************************************************************
        '   Contract: q_belmemex_as_nc_type_list
        '           Description : Fetch list of enums for asset_num_data
        '           Parent_Tables (one-to-many): None 
        '           Child_Tables (many-to-one): None
        '**************************************************************************************************

        Dim sql As String
        Dim row As Integer
        Dim count As Integer
        Dim sql_parameter_count As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim count_only As Boolean

        ' UBound with dimension 1 is the same bound as GetUpperBound(0) in the other functions.
        sql_parameter_count = UBound(sql_parameters, 1)

        For row = 0 To sql_parameter_count

            If sql_parameters(row, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(row, 0)))

                    Case "COUNT_ONLY" : If sql_parameters(row, 1) = 1 Then count_only = True

                End Select
            End If
        Next row

        ' SQL Server requires every ORDER BY item to appear in the select list of a DISTINCT
        ' query, so return_columns must include belmemex_point_name.
        sql = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from ref_BelmeMex_as_nc_type" & _
        " order by " & " belmemex_point_name"

        sql_command.CommandText = sql

        sql_command.Connection = sql_connection

        sql_adapter.SelectCommand = sql_command

        ' count is still 0 here, and a maxRecords of 0 makes Fill load every row from record 0.
        sql_adapter.Fill(return_dataset, 0, count, "q_belmemex_as_nc_type_list")

        ' The count is read from the table this call filled.
        Return return_dataset.Tables("q_belmemex_as_nc_type_list").Rows.Count()

    End Function

    ''' <summary>
    ''' Lists assets by lc_user_as_tag and by segment site. Names other than the four handled below
    ''' are ignored, unlike q_belmemex_asset_list_by_user_aa_id, which treats them as asset columns.
    ''' </summary>
    Public Function q_belmemex_asset_list_by_user_tag_id(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql As String
        Dim string_sql As String = ""
        Dim row As Integer
        Dim count As Integer
        Dim sql_parameter_count As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim sql_parameter As String
        Dim setTotalRowCount As Boolean = False

        Try

            ' Besides the two flags, only LC_USER_AS_TAG and SEGMENT_SITE add filters.
            sql_parameter_count = sql_parameters.GetUpperBound(0)

            For row = 0 To sql_parameter_count

                If sql_parameters(row, 1) <> "" Then

                    sql_parameter = UCase(RTrim(sql_parameters(row, 0)))

                    Select Case sql_parameter

                        Case "COUNT_ONLY"

                            If sql_parameters(row, 1) = 1 Then count_only = True

                        Case "STRUCTURE_ONLY"

                            If sql_parameters(row, 1) = 1 Then structure_only = True


                        Case "LC_USER_AS_TAG"

                            ' The value is compared as quoted text with any single quotes doubled.
                            string_sql = string_sql & "asset.lc_user_as_tag = '" & Replace(sql_parameters(row, 1) & "", "'", "''") & "' and "

                        Case "SEGMENT_SITE"

                            ' segment_on_site is left-joined, but this where condition drops any
                            ' row with no site link once a site is given.
                            string_sql = string_sql & "segment_on_site.site_code = '" & Replace(sql_parameters(row, 1) & "", "'", "''") & "' and "
                            setTotalRowCount = True

                    End Select

                End If

            Next row

            ' Unlike the aa_id list, the count here uses the same FROM and joins as the row query.
            If count_only = True Then

                sql = "Select count(*) "

            Else 'If count_only = True

                'Start Filling declaration

                sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")

            End If
            ' The inner join to asset_on_segment gives one row per asset and segment pair and
            ' leaves out assets that are on no segment.
            sql = sql & " FROM asset INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID  " & _
                "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

            ' Trailing " and " text from the last filter goes through removeLastAndORInString
            ' before the where clause is appended.
            If string_sql <> "" Then sql = sql & " where " & ClsUtil.removeLastAndORInString(string_sql)

            If count_only = True Then

                ' The count is returned here, so COUNT_ONLY overrides STRUCTURE_ONLY.
                count = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0L)

                Return count

            End If

            If structure_only = True Then
                ' 1 = 2 keeps the column schema while returning no rows.
                If string_sql <> "" Then sql = sql & " and 1 = 2" Else sql = sql & " where 1 = 2"
            End If

            sql_command.CommandText = sql

            sql_command.Connection = sql_connection

            sql_adapter.SelectCommand = sql_command


            ' The rows are filled into "asset_by_user_tag_id", but the return value reads the
            ' first table in the DataSet.
            sql_adapter.Fill(return_dataset, "asset_by_user_tag_id")


            Return return_dataset.Tables(0).Rows.Count


        Catch ex As Exception

            ' Errors are passed on to the caller.
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Same shape as q_belmemex_asset_list_by_user_tag_id, but filtering on user_tag_ident and
    ''' SITE_ID and filling "asset_by_user_tag_ident".
    ''' </summary>
    Public Function q_belmemex_asset_list_by_asset_name(ByVal sql_connection As System.Data.SqlClient.SqlConnection, _
                              ByVal sql_parameters(,) As Object, _
                              ByVal return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql As String
        Dim string_sql As String = ""
        Dim row As Integer
        Dim count As Integer
        Dim sql_parameter_count As Integer
        Dim sql_command As New SqlCommand()
        Dim sql_adapter As New SqlDataAdapter()
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim sql_parameter As String
        Dim setTotalRowCount As Boolean = False

        Try

            sql_parameter_count = sql_parameters.GetUpperBound(0)

            For row = 0 To sql_parameter_count

                If sql_parameters(row, 1) <> "" Then

                    sql_parameter = UCase(RTrim(sql_parameters(row, 0)))

                    Select Case sql_parameter

                        Case "COUNT_ONLY"

                            If sql_parameters(row, 1) = 1 Then count_only = True

                        Case "STRUCTURE_ONLY"

                            If sql_parameters(row, 1) = 1 Then structure_only = True


                        Case "USER_TAG_IDENT"

                            string_sql = string_sql & "asset.user_tag_ident = '" & Replace(sql_parameters(row, 1) & "", "'", "''") & "' and "

                        Case "SITE_ID"

                            ' A SITE_ID of -1 adds no site clause, so assets on all sites are
                            ' listed.
                            If sql_parameters(row, 1) <> "-1" Then
                                string_sql = string_sql & "segment_on_site.site_code = '" & Replace(sql_parameters(row, 1) & "", "'", "''") & "' and "
                            End If
                            setTotalRowCount = True

                    End Select

                End If

            Next row

            If count_only = True Then

                ' The count form shares the FROM and where clause added below.
                sql = "Select count(*) "

            Else 'If count_only = True

                'Start Filling declaration

                sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")

            End If
            ' The inner join to asset_on_segment excludes assets on no segment. The left join
            ' keeps assets without a site unless a site filter is applied.
            sql = sql & " FROM asset INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID  " & _
                "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

            ' With only SITE_ID -1 and no other filter, string_sql stays empty and no where clause
            ' is added.
            If string_sql <> "" Then sql = sql & " where " & ClsUtil.removeLastAndORInString(string_sql)

            If count_only = True Then

                ' The count is returned before any STRUCTURE_ONLY condition is added.
                count = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0L)

                Return count

            End If

            If structure_only = True Then
                ' No rows are returned, only the column layout of the select.
                If string_sql <> "" Then sql = sql & " and 1 = 2" Else sql = sql & " where 1 = 2"
            End If

            sql_command.CommandText = sql

            sql_command.Connection = sql_connection

            sql_adapter.SelectCommand = sql_command

            ' The rows are filled into "asset_by_user_tag_ident".
            sql_adapter.Fill(return_dataset, "asset_by_user_tag_ident")

            ' The count comes from the first table in return_dataset, which is this one when the
            ' caller passes an empty DataSet.
            Return return_dataset.Tables(0).Rows.Count

        Catch ex As Exception

            ' Any exception from the query goes to the caller.
            Throw ex

        End Try

    End Function


End Class
End Namespace

' Builds and runs SQL Server SELECT statements over assets, segments, sites, models and test
' events for the partial clsDBAssetQrys class. Each query method walks a two-column sql_parameters
' array of name/value pairs. It turns the names it recognises into filter fragments, passing each
' value through QuoteSqlValue, and takes its column list from _clsDBGlobs.BuildSelectColumns. It
' then either hands the text to _clsDBGlobs.GetCountOnly when COUNT_ONLY is 1, or fills a named
' table in the caller's DataSet through a SqlDataAdapter. Option Strict Off lets the loops compare
' Object parameter values with strings and numbers through late binding.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBAssetQrys


    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal by doubling each apostrophe, so O'Brien
    ''' becomes O''Brien. Nothing and DBNull become an empty string, so the caller's surrounding
    ''' quotes give ''. Percent and underscore pass through unchanged, so inside the LIKE patterns
    ''' below they still act as wildcards.
    ''' </summary>
    Private Shared Function QuoteSqlValue(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return CStr(value).Replace("'", "''")
    End Function


    ''' <summary>
    ''' Selects the caller's columns from asset_on_segment joined to its segment and asset, with
    ''' segment_on_site left-joined so rows without a site link are kept. MIN_GMT and MAX_GMT bound
    ''' gmt_installed inclusively. Any other non-empty name becomes an equality test on the
    ''' asset_on_segment column of that name, and all tests are ANDed together.
    ''' </summary>
    Public Function q_belmemex_as_by_sg_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As DataSet
        Dim sql_str As String
        Dim countSql As String = ""
        Dim asOnSegmentSql As String = ""
        Dim idx As Integer
        Dim parameter_count As Integer

        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter


        Dim count_only As Boolean
        Dim installed_only As Boolean


        Try
            For idx = 0 To sql_parameters.GetUpperBound(0)
                ' Pairs whose value is empty are skipped; under late binding a Nothing value also
                ' equals "", so unset slots never add a filter.
                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))
                        Case "COUNT_ONLY"
                            ' The value may arrive as the number 1 or the string "1"; the
                            ' late-bound comparison converts it, so both turn count mode on.
                            If sql_parameters(idx, 1) = 1 Then count_only = True
                        Case "INSTALLED_ONLY"
                            If sql_parameters(idx, 1) = 1 Then installed_only = True
                        Case "MIN_GMT"
                            asOnSegmentSql = asOnSegmentSql & "asset_on_segment.gmt_installed >= '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                        Case "MAX_GMT"
                            asOnSegmentSql = asOnSegmentSql & "asset_on_segment.gmt_installed <= '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                        Case Else
                            ' Example: the pair ("segment_uuid", "x1") adds an equality test
                            ' against 'x1' on the column name produced by QuoteSqlIdentifier,
                            ' followed by a trailing "and ".
                            asOnSegmentSql = asOnSegmentSql + "asset_on_segment." & QuoteSqlIdentifier(sql_parameters(idx, 0)) & "='" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                    End Select
                End If
            Next idx

            countSql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset_on_segment " & _
                " INNER JOIN segment ON asset_on_segment.segment_uuid = segment.segment_uuid" & _
                " INNER JOIN asset ON asset_on_segment.asset_UUID = asset.UUID " & _
                " LEFT JOIN segment_on_site ON asset_on_segment.segment_uuid = segment_on_site.segment_uuid "

            If asOnSegmentSql <> "" Then
                ' The fragment list always ends in a dangling "and ", and it goes through
                ' ClsUtil.removeLastAndORInString before it becomes the WHERE clause.
                countSql = countSql & " where " & ClsUtil.removeLastAndORInString(asOnSegmentSql)
            End If

            If count_only Then
                parameter_count = _clsDBGlobs.GetCountOnly(sql_connection, countSql, False, 0L)
                ' In count mode the count query runs, but its result is not passed back; the
                ' caller gets return_dataset as it was passed in, with no rows added.
                Return return_dataset
            End If

            cmd.CommandText = countSql
            cmd.Connection = sql_connection
            da.SelectCommand = cmd
            ' The optional return_dataset defaults to Nothing, so callers must supply a DataSet
            ' for Fill on this path.
            da.Fill(return_dataset, "asset_on_segment")

            Return return_dataset

        Catch e As Exception
            Throw e
        End Try
    End Function


    ''' <summary>
    ''' Returns the rows filled into the q_belmemex_as_list_by_model table, or the GetCountOnly
    ''' result when COUNT_ONLY is 1.
    ''' </summary>
    Public Function q_belmemex_as_list_by_model(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer


        Dim sql_str As String
        Dim countSql As String = ""
        Dim RowCount As Integer
        Dim parameter_count As Integer
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim count_only As Boolean


        For idx As Integer = 0 To sql_parameters.GetUpperBound(0)
            ' ignore parameters that have the default value
            If sql_parameters(idx, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(idx, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then count_only = True
                    Case Else
                        ' Every filter other than COUNT_ONLY is an equality test on the
                        ' asset_model column named by the parameter; ("model_id", "7") adds a test
                        ' against '7' and a trailing "and ".
                        countSql = countSql & "asset_model." & QuoteSqlIdentifier(sql_parameters(idx, 0)) & "='" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                End Select
            End If
        Next idx

        ' The inner joins keep only assets that have a model row, a site whose site_code matches
        ' asset_org_site, and a matching asset type; assets missing any of these are dropped.
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset " & _
         " INNER JOIN asset_model ON asset.UUID = asset_model.asset_UUID " & _
         " INNER JOIN site ON  site.site_code=asset.asset_org_site " & _
         " INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_asset_type.as_type_code=asset.as_type_code "

        If countSql <> "" Then
            sql_str = sql_str + " where " & ClsUtil.removeLastAndORInString(countSql)
        End If


        If count_only Then
            parameter_count = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
            ' In count mode the integer from GetCountOnly is returned and return_dataset is left
            ' untouched.
            Return parameter_count
        End If

        cmd.CommandText = sql_str
        cmd.Connection = sql_connection
        da.SelectCommand = cmd
        da.Fill(return_dataset, "q_belmemex_as_list_by_model")

        ' This is the row count of the named table after Fill, so rows already in that table from
        ' an earlier call on the same DataSet are counted too.
        RowCount = return_dataset.Tables("q_belmemex_as_list_by_model").Rows.Count

        Return RowCount

    End Function

    ''' <summary>
    ''' Lists active placements (rstat_type_code = 1) with each asset's user tag, parent segment and
    ''' site, and class name, each row typed 'A'. Extra filters are equality tests on
    ''' asset_on_segment columns. The method returns the GetCountOnly result in count mode,
    ''' otherwise the row count of the as_child table.
    ''' </summary>
    Public Function q_belmemex_as_with_user_tag(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim count_only As Boolean
        Dim sql_str As String
        Dim countSql As String
        Dim idx As Integer
        Dim parameter_count As Integer
        Dim RowCount As Integer
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter

        Dim whereSql As String = ""
        Dim topSql As String = ""


        Try
            ' UBound(sql_parameters, 1) is the upper bound of the first dimension, the same bound
            ' the other methods read with GetUpperBound(0).
            For idx = 0 To UBound(sql_parameters, 1)
                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then count_only = True
                        Case "RESULTS_LIMIT"
                            ' Only a positive limit adds TOP; CLng converts the value, so 25 or
                            ' "25" both give SELECT TOP 25.
                            If sql_parameters(idx, 1) > 0 Then topSql = " TOP " & CLng(sql_parameters(idx, 1))
                        Case Else
                            whereSql = whereSql & "asset_on_segment." & QuoteSqlIdentifier(sql_parameters(idx, 0)) & " = '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                    End Select

                End If
            Next idx
            If Not count_only Then
                ' This is a nested join: asset is joined to asset_on_segment and segment_on_site
                ' first, and the ON clause that follows links that whole group to the asset type
                ' by site, id and type code.
                sql_str = "SELECT " + topSql + " asset.asset_org_site AS child_site, asset.UUID AS child_id" + _
                    ", asset.lc_user_as_tag AS 'user_tag', segment_on_site.site_code AS parent_site, asset_on_segment.segment_uuid AS parent_id" + _
                    ", asset.user_tag_ident AS user_tag_ident" + _
                    ", 'A' AS type, ref_BelmeMex_asset_class.belmemex_as_class_name AS type_name" + _
                    " FROM ref_BelmeMex_asset_type" + _
                    " INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id" + _
                    " INNER JOIN asset " + _
                    "	    INNER JOIN asset_on_segment ON  asset.UUID = asset_on_segment.asset_UUID  " + _
                    "    LEFT JOIN segment_on_site ON segment_on_site.segment_UUID = asset_on_segment.segment_UUID" + _
                    " ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site" + _
                    " AND  ref_BelmeMex_asset_type.as_db_id = asset.as_db_id" + _
                    " And ref_BelmeMex_asset_type.as_type_code = asset.as_type_code " + _
                    " WHERE (asset_on_segment.rstat_type_code = 1)  "
            Else
                ' The count form reads asset_on_segment alone, without the asset-type joins, so
                ' its count can differ from the number of rows the full query returns. Filters
                ' must name asset_on_segment columns to fit both forms.
                sql_str = "Select count(*) from asset_on_segment where rstat_type_code = 1"
            End If

            If whereSql <> "" Then
                ' Both query forms already end in a WHERE clause, so extra filters are appended
                ' with "and".
                sql_str = sql_str + " and " & ClsUtil.removeLastAndORInString(whereSql)
            End If

            If count_only Then
                parameter_count = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0L)
                Return parameter_count
            End If

            ' ORDER BY is added only after the count branch has returned, because the count query
            ' has no asset table to sort by.
            sql_str = sql_str & " ORDER BY asset.user_tag_ident"

            cmd.CommandText = sql_str
            cmd.Connection = sql_connection
            da.SelectCommand = cmd
            da.Fill(return_dataset, "as_child")

            RowCount = return_dataset.Tables("as_child").Rows.Count
            Return RowCount
        Catch e As Exception
            Throw e
        End Try

    End Function

    ''' <summary>
    ''' Finds assets whose user_tag_ident or lc_user_as_tag contains any of the given texts,
    ''' optionally limited to one segment site. It returns the GetCountOnly result in count mode, or
    ''' otherwise the row count of the filled table.
    ''' </summary>
    Public Function q_belmemex_as_using_like(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim count_only As Boolean
        Dim sql_str As String
        Dim countSql As String = ""
        Dim asSql As String = ""
        Dim siteSql As String = ""
        Dim idx As Integer
        Dim parameter_count As Integer
        Dim RowCount As Integer
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim topExpression As String = ""

        Try
            For idx = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then count_only = True
                        Case "SEGMENT_SITE"
                            ' A site value of "-1" adds no site filter.
                            If Not sql_parameters(idx, 1) = "-1" Then
                                siteSql = siteSql + "segment_on_site.site_code = '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                            End If
                        Case "ASSET_NAME"
                            ' Name fragments are OR'd together and wrapped in parentheses, so a
                            ' site filter applies to every name match: site and (name or tag).
                            asSql = asSql + "asset.user_tag_ident LIKE '%" & QuoteSqlValue(sql_parameters(idx, 1)) & "%' or "
                        Case "LC_USER_AS_TAG"
                            asSql = asSql + "asset.lc_user_as_tag LIKE '%" & QuoteSqlValue(sql_parameters(idx, 1)) & "%' or "
                        Case "RESULTS_LIMIT"
                            ' As in the other methods, only a positive limit produces TOP n,
                            ' placed right after SELECT.
                            If sql_parameters(idx, 1) > 0 Then topExpression = " TOP " & CLng(sql_parameters(idx, 1)) & " "
                    End Select
                End If
            Next idx


            countSql = "SELECT " & topExpression & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", 'A' AS type " & _
                " FROM ref_BelmeMex_asset_type " & _
                " INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " & _
                " INNER JOIN asset " & _
                "       INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " & _
                "    ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site" & _
                " AND  ref_BelmeMex_asset_type.as_db_id = asset.as_db_id" & _
                " And ref_BelmeMex_asset_type.as_type_code = asset.as_type_code " & _
                " LEFT JOIN  segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid "


            If asSql <> "" Then
                ' Trims the trailing "or" by cutting everything after the last apostrophe, so
                ' "asset.user_tag_ident LIKE '%ab%' or " becomes "asset.user_tag_ident LIKE
                ' '%ab%'". Doubled apostrophes inside a value come before the closing one, so they
                ' are not cut.
                If Not asSql.EndsWith("'") Then
                    asSql = asSql.Remove(asSql.LastIndexOf("'") + 1, asSql.Length - asSql.LastIndexOf("'") - 1)
                End If
                ' siteSql keeps its trailing "and", which joins it to the parenthesised name test.
                ' Example: site S1 with name ab gives site_code = 'S1' and (user_tag_ident LIKE
                ' '%ab%').
                countSql = countSql & " where " & siteSql & "(" & ClsUtil.removeLastAndORInString(asSql) & ")"
            ElseIf siteSql <> "" Then
                ' With no name fragments, the site tests alone form the WHERE clause, and their
                ' dangling "and" goes through removeLastAndORInString.
                countSql = countSql & " where " & ClsUtil.removeLastAndORInString(siteSql)
            End If

            If count_only Then
                parameter_count = _clsDBGlobs.GetCountOnly(sql_connection, countSql, False, 0L)
                Return parameter_count
            End If


            ' Sorting is added only to the row query; the count query is sent without ORDER BY.
            countSql = countSql & " ORDER BY asset.user_tag_ident"

            cmd.CommandText = countSql
            cmd.Connection = sql_connection
            da.SelectCommand = cmd
            da.Fill(return_dataset, "q_belmemex_as_using_like")

            RowCount = return_dataset.Tables("q_belmemex_as_using_like").Rows.Count
            Return RowCount
        Catch e As Exception
            Throw e
        End Try

    End Function

    ''' <summary>
    ''' Searches assets and segments by NAME text and returns both kinds in one result, with rows
    ''' marked 'A' or 'S'. The two SELECTs are combined with UNION, so the asset and segment column
    ''' lists must match in count and type. Both lists must also yield a user_tag_ident column for
    ''' the outer ORDER BY, and UNION drops rows that are identical.
    ''' </summary>
    Public Function q_belmemex_as_and_seg_using_like(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal assetreturn_columns(,) As Object, ByVal segmentreturn_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As DataSet


        Dim asSql As String = ""
        Dim asFinalSql As String = ""
        Dim segSql As String = ""
        Dim segFinalSql As String = ""
        Dim sql_str As String
        Dim countSql As String = ""

        Dim idx As Integer
        Dim parameter_count As Integer

        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter

        Dim count_only As Boolean
        Dim unionFinalSql As String = ""


        Dim topCountExpression As String = ""
        Dim topUnionExpression As String = ""

        Try
            For idx = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then count_only = True
                        Case "SEGMENT_SITE"
                            If Not sql_parameters(idx, 1) = "-1" Then
                                ' Each parameter appends to both fragment lists in arrival order,
                                ' site tests with "and" and name tests with "or", without
                                ' parentheses. SQL's rule that AND binds before OR therefore
                                ' decides how several names combine with a site.
                                asFinalSql = asFinalSql & "segment_on_site.site_code = '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                                segFinalSql = segFinalSql & "segment_on_site.site_code = '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                            End If
                        Case "NAME"
                            asFinalSql = asFinalSql & "asset.user_tag_ident LIKE '%" & QuoteSqlValue(sql_parameters(idx, 1)) & "%' or "
                            segFinalSql = segFinalSql & "segment.user_tag_ident LIKE '%" & QuoteSqlValue(sql_parameters(idx, 1)) & "%' or "
                        Case "RESULTS_LIMIT"
                            ' The limit is used twice, inside the asset SELECT and on the outer
                            ' union; the segment SELECT has no limit of its own.
                            If sql_parameters(idx, 1) > 0 Then topCountExpression = " TOP " & CLng(sql_parameters(idx, 1)) & " "
                    End Select
                End If
            Next idx

            asSql = "SELECT " & topCountExpression & _clsDBGlobs.BuildSelectColumns(assetreturn_columns, "") & ", 'A' AS type" & _
                " FROM ref_BelmeMex_asset_type" & _
                " INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id" & _
                " INNER JOIN asset  " & _
                "  INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID  " & _
                "   LEFT JOIN segment_on_site ON segment_on_site.segment_UUID = asset_on_segment.segment_UUID" & _
                " ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site" & _
                " AND ref_BelmeMex_asset_type.as_db_id = asset.as_db_id" & _
                " And ref_BelmeMex_asset_type.as_type_code = asset.as_type_code  "

            If asFinalSql <> "" Then
                If Not asFinalSql.EndsWith("'") Then
                    asFinalSql = asFinalSql.Remove(asFinalSql.LastIndexOf("'") + 1, asFinalSql.Length - asFinalSql.LastIndexOf("'") - 1)
                End If
                asSql = asSql & " where " & ClsUtil.removeLastAndORInString(asFinalSql)
            End If

            ' Only segments that appear as a child in segment_child are returned, each joined to
            ' its type by site, id and type code. segment_on_site is joined once under the alias
            ' parent_segment and once unaliased, and the filters use the unaliased copy.
            segSql = "SELECT " & _clsDBGlobs.BuildSelectColumns(segmentreturn_columns, "") & ", 'S' AS type" & _
                " FROM segment" & _
                " INNER JOIN segment_child ON segment.segment_uuid = segment_child.child_segment_uuid " & _
                " INNER JOIN segment_type ON segment.sg_db_site = segment_type.sg_db_site" & _
                " AND segment.sg_db_id = segment_type.sg_db_id" & _
                " AND segment.sg_type_code = segment_type.sg_type_code" & _
                " LEFT JOIN segment_on_site parent_segment ON parent_segment.segment_UUID = segment.segment_UUID " & _
                " LEFT JOIN segment_on_site ON segment_child.child_segment_uuid = segment_on_site.segment_UUID "


            If segFinalSql <> "" Then
                If Not segFinalSql.EndsWith("'") Then
                    segFinalSql = segFinalSql.Remove(segFinalSql.LastIndexOf("'") + 1, segFinalSql.Length - segFinalSql.LastIndexOf("'") - 1)
                End If
                segSql = segSql & " where " & ClsUtil.removeLastAndORInString(segFinalSql)
            End If

            ' The union is wrapped as a derived table named results, so TOP and ORDER BY apply to
            ' the combined rows; in count mode this whole text, ORDER BY included, goes to
            ' GetCountOnly.
            unionFinalSql = "SELECT " & topCountExpression & " * FROM (" & asSql & " Union " & segSql & ") as results ORDER BY user_tag_ident"

            If count_only Then
                parameter_count = _clsDBGlobs.GetCountOnly(sql_connection, unionFinalSql, False, 0L)
                ' Count mode does not pass back the count; it returns return_dataset as it was
                ' passed in.
                Return return_dataset
            End If

            cmd.CommandText = unionFinalSql
            cmd.Connection = sql_connection
            da.SelectCommand = cmd
            da.Fill(return_dataset, "q_belmemex_as_and_seg_using_like")

            Return return_dataset

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lists assets with their model, user and type details left-joined, restricted to the UUIDs
    ''' found in column 1 of the first table of assets_dataset; sql_parameters is not read. If
    ''' assets_dataset is Nothing or its first table is empty, no WHERE is added and every asset is
    ''' selected.
    ''' </summary>
    Public Function q_belmemex_as_list_assign_summary_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal assets_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String
        Dim additonalSqlStr As String = ""
        Dim idx As Integer
        Dim da As New SqlDataAdapter
        Dim cmd As New SqlCommand
        Dim select_columns As String
        If assets_dataset IsNot Nothing Then
            If assets_dataset.Tables.Count > 0 Then
                For idx = 0 To assets_dataset.Tables(0).Rows.Count - 1
                    ' Column index 1 of each row must hold the asset UUID; rows u1 and u2 give
                    ' (asset.UUID = 'u1') or (asset.UUID = 'u2') or.
                    additonalSqlStr = additonalSqlStr & "(asset.UUID = '" & QuoteSqlValue(assets_dataset.Tables(0).Rows(idx).Item(1)) & "') or "
                Next
            End If
        End If


        select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        sql_str = "Select " & select_columns & " FROM asset" & _
                  " left join asset_model on asset_model.asset_UUID = asset.UUID" & _
                  " left join model on model.model_id = asset_model.model_id" & _
                  " left join aa_user_global on aa_user_global.user_g_aa_id = asset.lc_aa_tmp_id" & _
                  " left join ref_belmemex_asset_type on ref_belmemex_asset_type.as_type_code = asset.as_type_code"

        If additonalSqlStr <> "" Then
            ' Cuts everything after the last closing parenthesis, dropping the final "or", before
            ' removeLastAndORInString is applied.
            If Not additonalSqlStr.EndsWith(")") Then
                additonalSqlStr = additonalSqlStr.Remove(additonalSqlStr.LastIndexOf(")") + 1, additonalSqlStr.Length - additonalSqlStr.LastIndexOf(")") - 1)
            End If
            sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(additonalSqlStr)
        End If


        Dim RowCount As Integer

        ' Clear empties every table in return_dataset, not only this one, so earlier results
        ' stored in it are lost. return_dataset must be supplied, because calling Clear on Nothing
        ' throws.
        return_dataset.Clear()

        cmd.CommandText = sql_str
        cmd.Connection = sql_connection

        da.SelectCommand = cmd
        da.Fill(return_dataset, "q_belmemex_as_list_assign_summary_list")

        RowCount = return_dataset.Tables("q_belmemex_as_list_assign_summary_list").Rows.Count

        Return RowCount


    End Function

    ''' <summary>
    ''' Returns each asset's most recent belmemex_test_event row: a grouped subquery finds
    ''' max(gmt_event) per asset, and the outer query joins back on asset UUID and that time. If two
    ''' events of one asset share the latest time, both rows come back.
    ''' </summary>
    Public Function q_belmemex_all_tech_type_last_test_event(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim count_only As Boolean
        Dim countSql As String = ""
        Dim siteCodeSql As String = ""
        Dim idx As Integer
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter
        Try

            For idx = 0 To sql_parameters.GetUpperBound(0)
                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))
                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "SITE_CODE"
                            siteCodeSql = siteCodeSql & "segment_on_site.site_code = '" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                        ' These filters go inside the grouped subquery, before GROUP BY, so they
                        ' decide which events compete for the maximum. With events at t1 < t2 and
                        ' MAX_GMT_EVENT between them, the t1 event is returned.
                        Case "MIN_GMT_EVENT"
                            siteCodeSql = siteCodeSql & "gmt_event>='" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                        Case "MAX_GMT_EVENT"
                            siteCodeSql = siteCodeSql & "gmt_event<='" & QuoteSqlValue(sql_parameters(idx, 1)) & "' and "
                    End Select
                End If
            Next idx

            ' The subquery is left open here; the optional WHERE and then the group by clause are
            ' appended before it is closed as groupedAssets.
            countSql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM belmemex_test_event" & _
            " INNER JOIN  ( select asset_on_segment.asset_UUID,max(gmt_event) as max_time" & _
            "      from belmemex_test_event " & _
            "      left join asset_on_segment ON belmemex_test_event.asset_UUID = asset_on_segment.asset_UUID" & _
            "      left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

            If siteCodeSql <> "" Then
                If Not siteCodeSql.EndsWith("'") Then
                    siteCodeSql = siteCodeSql.Remove(siteCodeSql.LastIndexOf("'") + 1, siteCodeSql.Length - siteCodeSql.LastIndexOf("'") - 1)
                End If
                countSql = countSql & " where " & ClsUtil.removeLastAndORInString(siteCodeSql)
            End If

            countSql = countSql & " group by asset_on_segment.asset_UUID) groupedAssets" & _
            " on belmemex_test_event.asset_UUID=groupedAssets.asset_UUID and groupedAssets.max_time=belmemex_test_event.gmt_event" & _
            " LEFT JOIN asset on belmemex_test_event.asset_UUID=asset.UUID" & _
            " order by belmemex_test_event.asset_UUID asc"

            If count_only Then
                ' Count mode returns GetCountOnly's result directly, and the text it receives
                ' still carries the ORDER BY.
                Return _clsDBGlobs.GetCountOnly(sql_connection, countSql, False, 0L)
            Else
                cmd.CommandText = countSql
                cmd.Connection = sql_connection
                da.SelectCommand = cmd
                da.Fill(return_dataset, "q_belmemex_all_tech_type_last_test_event")
                Return return_dataset.Tables("q_belmemex_all_tech_type_last_test_event").Rows.Count
            End If
        Catch e As Exception
            Throw e
        End Try
    End Function
End Class
End Namespace

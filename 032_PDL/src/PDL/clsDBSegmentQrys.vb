' Builds and runs SQL Server SELECT queries over segment tables and their reference tables, plus
' two methods that renumber child ordering inside a transaction. Most public methods share one
' shape. They scan a two-column array of key/value pairs, and reserved keys such as COUNT_ONLY or
' STRUCTURE_ONLY set flags while other non-empty pairs become quoted equality terms ending in '
' and '. The terms follow a fixed FROM/JOIN text. The SQL then goes either to
' clsDBGlobals.GetCountOnly or through a SqlDataAdapter into the caller's DataSet under a fixed
' table name, and a row count from that DataSet is returned. Methods whose SQL ends in where 1 = 2
' load only a table's columns, and the parents_by methods climb segment_child with a recursive
' common table expression.
Namespace PDL
Public Class clsDBSegmentQrys

    ''' <summary>
    ''' Shared by all query methods to build column lists and run count queries; move_segment
    ''' creates its own clsDBGlobals instance instead of using this one.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Turns a comma-separated string into the body of a SQL IN list. Each item is trimmed,
    ''' stripped of surrounding single quotes, has its inner quotes doubled and is wrapped in quotes
    ''' again. For "A, 'B' ,C'D" the items become 'A', 'B' and 'C''D', and the result is
    ''' 'A','B','C''D'. An empty input still yields one item, the empty literal ''.
    ''' </summary>
    Private Function QuotedSqlList(ByVal list_str As String) As String
        Dim items() As String = list_str.Split(","c)
        For i As Integer = 0 To items.Length - 1
            ' Spaces are trimmed before quotes so that a padded item such as " 'B' " loses both.
            ' Outer quotes are removed before inner ones are doubled, so an item the caller
            ' already quoted is not escaped twice.
            items(i) = "'" & items(i).Trim().Trim("'"c).Replace("'", "''") & "'"
        Next
        Return String.Join(",", items)
    End Function


    '*******************************************************************************************
    '*  SEGMENT QUERIES
    '*******************************************************************************************
    Public Function query_sg(sql_connection As System.Data.SqlClient.SqlConnection, _
                             sql_parameters(,) As Object, return_columns(,) As Object, _
                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads segment rows joined to segment_type, eam_on_segment, segment_on_site and
        ' drive_on_segment. Each non-empty parameter pair adds one equality term, and COUNT_ONLY=1
        ' switches to count(*) over the same joins. When any term exists, the WHERE clause also
        ' requires segment.rstat_type_code = 1. With no filter terms no WHERE is written, so that
        ' active-record condition is not applied either.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                ' Pairs with an empty value are skipped entirely, COUNT_ONLY included, so an empty
                ' value never sets a flag or adds a term.
                If sql_parameters(idx, 1) <> "" Then

                    ' Keys are matched case-insensitively after trailing spaces are removed; any
                    ' key not listed below is taken as a column of segment.
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        ' SEGMENT_SITE and SITE_CODE are synonyms; both filter through the
                        ' segment_on_site join rather than a column of segment.
                        Case "SEGMENT_SITE", "SITE_CODE"
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                        Case Else
                            ' The column name is bracketed with any ] doubled, and the value has
                            ' its quotes doubled. A key user_tag_ident with the value O'Neil
                            ' therefore gives segment.[user_tag_ident] = 'O''Neil' and ...
                            where_clause = where_clause & "segment.[" & Trim(CStr(sql_parameters(idx, 0))).Replace("]", "]]") & "] = '" & CStr(sql_parameters(idx, 1)).Replace("'", "''") & "' and "
                    End Select

                End If

            Next

            ' Both branches carry the identical FROM/JOIN text, so the count agrees with the rows
            ' a full query would return; a change to one join list has to be mirrored in the
            ' other.
            If count_only = True Then
                sql_str = "Select count(*) FROM segment LEFT OUTER JOIN segment_type ON segment.sg_db_id = segment_type.sg_db_id AND segment.sg_db_site = segment_type.sg_db_site AND segment.sg_type_code = segment_type.sg_type_code LEFT JOIN eam_on_segment on segment.segment_UUID = eam_on_segment.segment_UUID left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID left join drive_on_segment on segment.segment_UUID= drive_on_segment.segment_UUID "
            Else
                sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment LEFT OUTER JOIN segment_type ON segment.sg_db_id = segment_type.sg_db_id AND segment.sg_db_site = segment_type.sg_db_site AND segment.sg_type_code = segment_type.sg_type_code LEFT JOIN eam_on_segment on segment.segment_UUID = eam_on_segment.segment_UUID left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID left join drive_on_segment on segment.segment_UUID= drive_on_segment.segment_UUID "
            End If

            If where_clause <> "" Then
                ' Every term leaves the loop ending in ' and '. The accumulated text goes through
                ' ClsUtil.removeLastAndORInString, and then the active-record term is appended
                ' with its own ' and '.
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and segment.rstat_type_code = 1"
            End If


            If count_only = True Then

                ' The count path returns from here without touching return_dataset, which may then
                ' be Nothing.
                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                ' No SqlParameters are used; every value is already inlined in sql_str.
                ' SqlDataAdapter.Fill opens the connection itself if it is closed and closes it
                ' again afterwards.
                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' return_dataset must be supplied on this path. Fill adds a table named segment,
                ' or appends rows to an existing one of that name. The returned count is from the
                ' DataSet's first table, which is this table only if it was the first present.
                da.Fill(return_dataset, "segment")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace.
            Throw
        End Try
    End Function
    '*******************************************************************************************
    '*  SEGMENT ON SITE QUERY
    '*******************************************************************************************
    Public Function query_sg_on_site(sql_connection As System.Data.SqlClient.SqlConnection, _
                             sql_parameters(,) As Object, return_columns(,) As Object, _
                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads segment_on_site rows with their segment left-joined. Unlike query_sg it adds no
        ' active-record term, and a single FROM text serves both forms, with only the column list
        ' switching between count(*) and the requested columns.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim col_clause As String
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        ' Both site keys compare segment_on_site.site_code with the raw value.
                        Case "SEGMENT_SITE", "SITE_CODE"
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                        ' SITE_CODE_LIST takes a comma-separated list that QuotedSqlList quotes
                        ' item by item, so "S1, S2" becomes segment_on_site.site_code in
                        ' ('S1','S2').
                        Case "SITE_CODE_LIST"
                            where_clause = where_clause & "segment_on_site.site_code in (" & QuotedSqlList(CStr(sql_parameters(idx, 1))) & ") and "
                        ' SEGMENT_UUID_LIST is wrapped in a single pair of quotes as given. To
                        ' match several ids, a caller must pass them with the inner quotes already
                        ' in place, e.g. a','b, which yields in ('a','b').
                        Case "SEGMENT_UUID_LIST"
                            where_clause = where_clause & "segment_on_site.segment_uuid in ('" & sql_parameters(idx, 1) & "') and "
                        ' IS_VIRTUAL is the one key that filters on the joined segment table;
                        ' other unknown keys are read as segment_on_site column names.
                        Case "IS_VIRTUAL"
                            where_clause = where_clause & "segment.is_virtual = '" & sql_parameters(idx, 1) & "' and "
                        Case Else
                            where_clause = where_clause & "segment_on_site." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "

                    End Select

                End If

            Next


            ' Only the column list differs between count and full queries; the FROM and WHERE text
            ' below are shared by both paths.
            If count_only = True Then
                col_clause = " count(*) "
            Else

                col_clause = _clsDBGlobs.BuildSelectColumns(return_columns, "")

            End If

            sql_str = "SELECT " + col_clause + " FROM segment_on_site left join segment on segment_on_site.segment_uuid=segment.segment_uuid "

            If where_clause <> "" Then
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' Rows go to a table named segment_on_site, and the count returned is taken from
                ' the DataSet's first table.
                da.Fill(return_dataset, "segment_on_site")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception

        End Try
    End Function
    '*******************************************************************************************
    '*******************************************************************************************
    Public Function query_sg_chr_data(sql_connection As System.Data.SqlClient.SqlConnection, _
                           sql_parameters(,) As Object, return_columns(,) As Object, _
                             Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads segment_chr_data rows joined to sg_chr_dat_type, eng_unit_type, eng_unit_enum,
        ' ref_unit_type and segment_on_site. Filtering, counting and the active-record term follow
        ' query_sg. This method has no Try block, so any exception reaches the caller directly.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter


        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    ' SEGMENT_SITE is the only site key here; SITE_CODE falls through to the Else
                    ' branch and is used as a segment_chr_data column name.
                    Case "SEGMENT_SITE"
                        where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                    Case Else
                        ' Unknown keys are inserted as segment_chr_data column names without
                        ' brackets, so they must be plain column names of that table.
                        where_clause = where_clause & "segment_chr_data." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "


                End Select

            End If

        Next

        ' The two FROM texts differ only in the column list and must stay identical for counts to
        ' match the row queries.
        If count_only = True Then
            sql_str = "Select count(*) FROM segment_chr_data LEFT JOIN sg_chr_dat_type ON  segment_chr_data.sc_db_id=sg_chr_dat_type.sc_db_id  AND  segment_chr_data.sc_db_site=sg_chr_dat_type.sc_db_site  AND  segment_chr_data.sc_type_code=sg_chr_dat_type.sc_type_code   LEFT JOIN eng_unit_type ON  segment_chr_data.eu_db_id=eng_unit_type.eu_db_id  AND  segment_chr_data.eu_db_site=eng_unit_type.eu_db_site  AND  segment_chr_data.eu_type_code=eng_unit_type.eu_type_code   LEFT JOIN eng_unit_enum ON  eng_unit_type.eu_db_id=eng_unit_enum.eu_db_id  AND  eng_unit_type.eu_db_site=eng_unit_enum.eu_db_site  AND  eng_unit_type.eu_type_code=eng_unit_enum.eu_type_code   LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code=ref_unit_type.ru_type_code LEFT JOIN segment_on_site on segment_chr_data.segment_UUID= segment_on_site.segment_UUID  "
        Else
            sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment_chr_data LEFT JOIN sg_chr_dat_type ON  segment_chr_data.sc_db_id=sg_chr_dat_type.sc_db_id  AND  segment_chr_data.sc_db_site=sg_chr_dat_type.sc_db_site  AND  segment_chr_data.sc_type_code=sg_chr_dat_type.sc_type_code   LEFT JOIN eng_unit_type ON  segment_chr_data.eu_db_id=eng_unit_type.eu_db_id  AND  segment_chr_data.eu_db_site=eng_unit_type.eu_db_site  AND  segment_chr_data.eu_type_code=eng_unit_type.eu_type_code   LEFT JOIN eng_unit_enum ON  eng_unit_type.eu_db_id=eng_unit_enum.eu_db_id  AND  eng_unit_type.eu_db_site=eng_unit_enum.eu_db_site  AND  eng_unit_type.eu_type_code=eng_unit_enum.eu_type_code   LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code=ref_unit_type.ru_type_code LEFT JOIN segment_on_site on segment_chr_data.segment_UUID= segment_on_site.segment_UUID  "

        End If

        If where_clause <> "" Then
            ' The active-record term applies to segment_chr_data, and only when at least one
            ' filter term was built.
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and segment_chr_data.rstat_type_code = 1"
        End If

        If count_only = True Then

            count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

            Return count_val

        Else

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            ' Rows land in a table named segment_chr_data; the count comes from the DataSet's
            ' first table.
            da.Fill(return_dataset, "segment_chr_data")

            Return return_dataset.Tables(0).Rows.Count()

        End If

    End Function

    '*******************************************************************************************
    Public Function query_sg_num_data(sql_connection As System.Data.SqlClient.SqlConnection, _
                            sql_parameters(,) As Object, return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer


        ' Same shape as query_sg_chr_data, over segment_num_data and sg_num_dat_type. Key
        ' handling, the active-record rule and the returned count work the same way, and there is
        ' no Try block.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    ' As in the chr_data query, only SEGMENT_SITE is routed to segment_on_site;
                    ' other keys name segment_num_data columns.
                    Case "SEGMENT_SITE"
                        where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                    Case Else
                        where_clause = where_clause & "segment_num_data." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "

                End Select

            End If

        Next

        If count_only = True Then
            sql_str = "Select count(*) FROM segment_num_data  LEFT JOIN sg_num_dat_type ON segment_num_data.sn_db_id=sg_num_dat_type.sn_db_id AND segment_num_data.sn_db_site=sg_num_dat_type.sn_db_site AND segment_num_data.sn_type_code=sg_num_dat_type.sn_type_code  LEFT JOIN eng_unit_type ON segment_num_data.eu_db_id=eng_unit_type.eu_db_id AND segment_num_data.eu_db_site=eng_unit_type.eu_db_site AND segment_num_data.eu_type_code=eng_unit_type.eu_type_code  LEFT JOIN eng_unit_enum ON eng_unit_type.eu_db_id=eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site=eng_unit_enum.eu_db_site AND eng_unit_type.eu_type_code=eng_unit_enum.eu_type_code  LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code=ref_unit_type.ru_type_code  LEFT JOIN segment_on_site on segment_num_data.segment_UUID= segment_on_site.segment_UUID  "
        Else
            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment_num_data  LEFT JOIN sg_num_dat_type ON segment_num_data.sn_db_id=sg_num_dat_type.sn_db_id AND segment_num_data.sn_db_site=sg_num_dat_type.sn_db_site AND segment_num_data.sn_type_code=sg_num_dat_type.sn_type_code  LEFT JOIN eng_unit_type ON segment_num_data.eu_db_id=eng_unit_type.eu_db_id AND segment_num_data.eu_db_site=eng_unit_type.eu_db_site AND segment_num_data.eu_type_code=eng_unit_type.eu_type_code  LEFT JOIN eng_unit_enum ON eng_unit_type.eu_db_id=eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site=eng_unit_enum.eu_db_site AND eng_unit_type.eu_type_code=eng_unit_enum.eu_type_code  LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code=ref_unit_type.ru_type_code  LEFT JOIN segment_on_site on segment_num_data.segment_UUID= segment_on_site.segment_UUID  "
        End If

        If where_clause <> "" Then
            ' The active-record term is on segment_num_data and is added only when filters exist.
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and segment_num_data.rstat_type_code = 1"
        End If

        If count_only = True Then

            count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

            Return count_val

        Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' return_dataset must be supplied here; rows go to a table named segment_num_data.
                da.Fill(return_dataset, "segment_num_data")

                Return return_dataset.Tables(0).Rows.Count()

            End If

    End Function
    '*******************************************************************************************
    Public Function query_sg_rt_configs(sql_connection As System.Data.SqlClient.SqlConnection, _
                           sql_parameters(,) As Object, return_columns(,) As Object, _
                             Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads segment_rt_configs rows joined to segment_on_site. The WHERE text is seeded with
        ' "(" so that the ")" appended after the active-record term closes a parenthesis around
        ' the whole condition. For the same reason, emptiness is tested against "(" rather than an
        ' empty string.
        Dim sql_str As String
        Dim where_clause As String = "("
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        ' SEGMENT_SITE filters through segment_on_site; any other key is taken as
                        ' a segment_rt_configs column.
                        Case "SEGMENT_SITE"
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                        Case Else
                            where_clause = where_clause & "segment_rt_configs." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "


                    End Select

                End If

            Next

            If count_only = True Then
                sql_str = "Select count(*) from segment_rt_configs"
            Else
                sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment_rt_configs left join segment_on_site on segment_rt_configs.segment_UUID= segment_on_site.segment_UUID "
            End If

            ' An unchanged "(" means no filter term was added, and then neither WHERE nor the
            ' active-record term is written.
            If where_clause <> "(" Then
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and segment_rt_configs.rstat_type_code = 1)"

            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' Rows go to a table named segment_rt_configs; the count is read from the
                ' DataSet's first table.
                da.Fill(return_dataset, "segment_rt_configs")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception

        End Try
    End Function

    '*******************************************************************************************
    Public Function query_sg_parent(sql_connection As System.Data.SqlClient.SqlConnection, _
                                   sql_parameters(,) As Object, return_columns(,) As Object, _
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Returns segment rows reached through segment_child.child_segment_uuid, with their type
        ' and site. Filter keys name segment_child columns, so segment_uuid selects by the parent
        ' column of the link, and the rows describe that parent's child segments. Results are
        ' stored under the table name segment_parent.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    ' SEGMENT_SITE filters on the child segment's site via segment_on_site; other
                    ' keys become segment_child columns.
                    Case "SEGMENT_SITE"
                        where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "

                    Case Else
                        where_clause = where_clause & "segment_child." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                End Select

            End If

        Next

        If count_only = True Then
            sql_str = "Select count(*) from segment_child"
        Else
            ' INNER JOIN segment_child keeps only segments that appear as a child in some link;
            ' the type and site joins are left joins and never drop rows.
            sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment LEFT JOIN segment_type ON segment.sg_type_code = segment_type.sg_type_code AND segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id INNER JOIN segment_child ON segment.segment_uuid = segment_child.child_segment_uuid LEFT JOIN segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID  "
        End If

        If where_clause <> "" Then
            ' The active-record term is on segment_child, so inactive links are excluded even when
            ' the segments themselves are active.
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and segment_child.rstat_type_code = 1"
        End If

        If count_only = True Then

            count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

            Return count_val

        Else

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            ' Rows go to segment_parent, and the count comes from the DataSet's first table.
            da.Fill(return_dataset, "segment_parent")

            Return return_dataset.Tables(0).Rows.Count()

        End If

    End Function
    '*******************************************************************************************
    Public Function query_sg_children(sql_connection As System.Data.SqlClient.SqlConnection, _
                                   sql_parameters(,) As Object, return_columns(,) As Object, _
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Returns the child segments of a parent. Segments are joined through segment_child on
        ' child_segment_uuid, along with their type and site, and ordered by ordering_seq.
        ' INSTALLED_NOW is set aside before the key switch. STRUCTURE_ONLY=1 runs a query that can
        ' match nothing, so Fill creates an empty segment_children table with segment_child's
        ' columns.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim idx As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            ' The empty-value check sits inside each filter case here rather than around the
            ' switch, so flag keys are examined whatever their value.
            If UCase(RTrim(sql_parameters(idx, 0))) <> "INSTALLED_NOW" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"

                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"

                        If sql_parameters(idx, 1) = 1 Then
                            structure_only = True
                        End If
                    Case "SEGMENT_SITE"

                        If sql_parameters(idx, 1) <> "" Then
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                        End If
                    Case Else
                        If sql_parameters(idx, 1) <> "" Then
                            where_clause = where_clause & "segment_child." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                        End If


                End Select

            End If

        Next

        If structure_only = True Then

            ' 1 = 2 is never true, so only the column layout of segment_child is loaded and the
            ' caller gets an empty table to fill.
            sql_str = "Select * from segment_child where 1 = 2"

        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment LEFT JOIN segment_type ON segment.sg_type_code = segment_type.sg_type_code AND segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id INNER JOIN segment_child ON segment.segment_uuid = segment_child.child_segment_uuid LEFT JOIN segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID  "

            If where_clause <> "" Then
                ' ORDER BY is appended only together with a WHERE clause; an unfiltered call
                ' returns rows in no guaranteed order.
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and (segment_child.rstat_type_code = 1)  order by ordering_seq"

            End If

        End If

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        ' Every path through this method fills return_dataset, and the value returned is the row
        ' count of its first table.
        da.Fill(return_dataset, "segment_children")

        Return return_dataset.Tables(0).Rows.Count()

    End Function

    ''' <summary>
    ''' Finds children in two steps. First the child_segment_uuid values of segment_child rows
    ''' matching the filters are read into return_dataset. Then those ids are turned into an IN
    ''' list, and the full segment rows are fetched, or counted when COUNT_ONLY=1. SEGMENT_SITE is
    ''' taken out of the filters and kept in site_code rather than becoming a segment_child column
    ''' term.
    ''' </summary>
    Public Function query_sg_children_old(sql_connection As System.Data.SqlClient.SqlConnection, _
                                   sql_parameters(,) As Object, return_columns(,) As Object, _
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String
        Dim sql_str_get_children As String
        Dim where_clause As String = ""
        Dim where_in_clause As String = ""
        Dim site_code As String = ""
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim count_val As Integer
        Dim row_cnt As Integer
        Dim idx As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If UCase(RTrim(sql_parameters(idx, 0))) <> "INSTALLED_NOW" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "SEGMENT_SITE"
                        site_code = sql_parameters(idx, 1)
                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            structure_only = True
                        End If
                    Case Else
                        If sql_parameters(idx, 1) <> "" Then
                            where_clause = where_clause & "segment_child." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                        End If


                End Select

            End If

        Next

        ' First get Child Segment UUIDs
        sql_str_get_children = "SELECT child_segment_uuid FROM segment_child "

        ' STRUCTURE_ONLY replaces the first query with one that returns no rows. row_cnt is then
        ' 0, so the method returns after this step, leaving only segment_child's empty layout in
        ' the DataSet.
        If structure_only = True Then
            sql_str_get_children = "Select * from segment_child where 1 = 2"
        Else
            If where_clause <> "" Then
                ' The first step's rows are sorted by ordering_seq only when filters exist, but
                ' the second query sorts again anyway.
                sql_str_get_children += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and (segment_child.rstat_type_code = 1) order by ordering_seq"
            End If
        End If

        sql_cmd.CommandText = sql_str_get_children
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        ' The first step fills the caller's DataSet itself, and its first table is then read as
        ' the list of child ids, so return_dataset should arrive empty.
        da.Fill(return_dataset, "segment_children")

        row_cnt = return_dataset.Tables(0).Rows.Count

        If row_cnt <> 0 Then

            ' Builds segment.segment_uuid in ('a','b') from the ids. Each id gets its own pair of
            ' quotes, and a comma follows every id except the last.
            where_clause = "segment.segment_uuid in ("

            Dim counter As Integer

            For counter = 0 To return_dataset.Tables(0).Rows.Count - 1

                where_clause = where_clause & "'" & return_dataset.Tables(0).Rows(counter).Item("child_segment_uuid").ToString() & "'"

                If counter < return_dataset.Tables(0).Rows.Count - 1 Then
                    where_clause = where_clause + ","
                End If

            Next

            where_clause = where_clause + ")"

            ' Reset removes every table from return_dataset, both the child-id table just read and
            ' anything the caller left in it. The second query therefore starts from an empty
            ' DataSet, and Tables(0) is its result.
            return_dataset.Reset()

            If count_only = True Then
                ' The count covers segment rows whose ids are in the list, without the type or
                ' child joins; after Reset the DataSet stays empty on this path.
                sql_str = "Select count(*) from segment where  (" + where_clause + ")"
                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
                row_cnt = count_val
            Else

                ' Sorting by ordering_seq from the segment_child join puts the children in their
                ' stored sequence.
                sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment LEFT JOIN segment_type ON segment.sg_type_code = segment_type.sg_type_code AND segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id INNER JOIN segment_child ON segment.segment_uuid = segment_child.child_segment_uuid  where (" + where_clause + ") order by ordering_seq"

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                da.Fill(return_dataset, "segment_children")

                row_cnt = return_dataset.Tables(0).Rows.Count()

            End If

        End If

        ' When no children were found, this is the first step's count of 0; otherwise it is the
        ' count or row total from the second step.
        Return row_cnt

    End Function

    ''' <summary>
    ''' Reads segment_type rows, filtered by equality on its columns. DISPLAY_ONLY adds
    ''' segment_type.display=1 only when its value is 1; any other value adds nothing. The name
    ''' ordering is appended only on the row path, after the count branch has already returned.
    ''' </summary>
    Public Function q_belmemex_sg_type_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                       Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    Case "DISPLAY_ONLY"

                        If sql_parameters(idx, 1) = 1 Then
                            where_clause = where_clause + "segment_type.display=1 and "

                        End If
                    Case Else
                        ' Unknown keys are taken as segment_type column names and compared with
                        ' the value in quotes.
                        where_clause = where_clause & "segment_type." & sql_parameters(idx, 0) & " ='" & sql_parameters(idx, 1) & "' and "

                End Select

            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM segment_type"
        Else
            sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment_type"
        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If


        If count_only = True Then
            count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
            Return count_val
        Else
            sql_str += " order by name"
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            ' Rows go to a table named q_belmemex_sg_type_list; the count is read from the
            ' DataSet's first table.
            da.Fill(return_dataset, "q_belmemex_sg_type_list")
            Return return_dataset.Tables(0).Rows.Count()

        End If
    End Function

    ''' <summary>
    ''' Loads the column layout of segment_on_site with no rows. The condition 1 = 2 is never true,
    ''' so Fill creates a q_belmemex_sg_on_site_tmp table that has the database table's columns and
    ''' stays empty.
    ''' </summary>
    Public Function q_belmemex_sg_on_site_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_cmd.CommandText = "Select * from segment_on_site where 1 = 2"
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_sg_on_site_tmp")

        ' The count is read from the named table rather than Tables(0), so it refers to this table
        ' even when the DataSet already held others. Fill adds no rows here, so the count is zero
        ' unless the table already existed with rows.
        Return return_dataset.Tables("q_belmemex_sg_on_site_tmp").Rows.Count()
    End Function
    ''' <summary>
    ''' Same layout-only load for segment, into a table named q_belmemex_sg_tmp.
    ''' </summary>
    Public Function q_belmemex_sg_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_cmd.CommandText = "Select * from segment where 1 = 2"
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_sg_tmp")

        Return return_dataset.Tables("q_belmemex_sg_tmp").Rows.Count()
    End Function

    ''' <summary>
    ''' Same layout-only load for drive_on_segment, into q_belmemex_drive_on_sg_tmp.
    ''' </summary>
    Public Function q_belmemex_drive_on_sg_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_cmd.CommandText = "Select * from drive_on_segment where 1 = 2"
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_drive_on_sg_tmp")

        Return return_dataset.Tables("q_belmemex_drive_on_sg_tmp").Rows.Count()
    End Function

    Public Function q_drive_on_segment(sql_connection As System.Data.SqlClient.SqlConnection, _
                        sql_parameters(,) As Object, return_columns(,) As Object, _
                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads drive_on_segment rows with their type from ref_BelmeMex_asset_type and the
        ' asset_on_segment rows of the same segment. ASSET_UUID filters through asset_on_segment,
        ' and no active-record term is added. The left join to asset_on_segment repeats a drive
        ' row once for each asset on its segment.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "ASSET_UUID"
                            where_clause = where_clause & "asset_on_segment.asset_uuid = '" & sql_parameters(idx, 1) & "' and "

                        Case Else
                            where_clause = where_clause & "drive_on_segment." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "


                    End Select

                End If

            Next

            ' Only the column list differs between the two forms. The FROM text is appended once
            ' below to whichever form was chosen, so counts and rows use the same joins.
            If count_only = True Then
                sql_str = "Select count(*)"
            Else
                sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            sql_str = sql_str & " FROM drive_on_segment " & _
                "left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.belmemex_as_type_id = drive_on_segment.belmemex_as_type_id " & _
                "left join asset_on_segment on asset_on_segment.segment_uuid=drive_on_segment.segment_uuid "

            If where_clause <> "" Then
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)

            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' Rows go to a table named drive_on_segment; the count comes from the DataSet's
                ' first table.
                da.Fill(return_dataset, "drive_on_segment")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception

        End Try
    End Function


    Public Function q_belmemex_sg_num_data_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Layout-only load of segment_num_data into q_belmemex_sg_num_data_tmp; the count is read
        ' from that named table.
        Dim sql_str As String
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_str = "Select * from segment_num_data where 1 = 2"

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_sg_num_data_tmp")

        Return return_dataset.Tables("q_belmemex_sg_num_data_tmp").Rows.Count()
    End Function
    Public Function q_belmemex_sg_chr_data_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Layout-only load of segment_chr_data into q_belmemex_sg_chr_data_tmp.
        Dim sql_str As String
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_str = "Select * from segment_chr_data where 1 = 2"

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_sg_chr_data_tmp")

        Return return_dataset.Tables("q_belmemex_sg_chr_data_tmp").Rows.Count()
    End Function
    Public Function q_belmemex_sg_rt_configs_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Layout-only load of segment_rt_configs into q_belmemex_sg_rt_configs_tmp.
        Dim sql_str As String
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_str = "Select * from segment_rt_configs where 1 = 2"

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_sg_rt_configs_tmp")

        Return return_dataset.Tables("q_belmemex_sg_rt_configs_tmp").Rows.Count()
    End Function

    Public Function query_site_sg_children(sql_connection As System.Data.SqlClient.SqlConnection, _
                        sql_parameters(,) As Object, return_columns(,) As Object, _
                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads child links from segment_child, joined to the child segment, its type, its EAM
        ' link, its site, and the parent segment under the alias segment_2. The inner joins drop
        ' links whose child segment or type row is missing. Filter keys name segment_child
        ' columns, and SEGMENT_SITE filters on the child's site.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "SEGMENT_SITE"
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "
                        Case Else
                            where_clause = where_clause & "segment_child." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "


                    End Select

                End If

            Next

            If count_only = True Then
                sql_str = "Select count(*) from segment_child "
            Else
                sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " from segment_child INNER JOIN segment ON segment_child.child_segment_uuid = segment.segment_uuid INNER JOIN segment_type ON segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id AND segment.sg_type_code = segment_type.sg_type_code LEFT JOIN eam_on_segment on segment_child.child_segment_uuid = eam_on_segment.segment_uuid LEFT JOIN segment_on_site on segment_on_site.segment_uuid = segment.segment_uuid LEFT JOIN segment AS segment_2 on segment_2.segment_UUID= segment_child.segment_uuid "
            End If

            If where_clause <> "" Then
                ' The active-record term is on segment_child and is added only when filters exist.
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause) + " and segment_child.rstat_type_code = 1"
            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                ' The sort by site, parent id and ordering_seq is appended only after the count
                ' branch has returned, so the count text never carries ORDER BY.
                sql_str += " ORDER BY segment_on_site.site_code, segment_child.segment_uuid, segment_child.ordering_seq"

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' Rows go to segment_children; the count is read from the DataSet's first table.
                da.Fill(return_dataset, "segment_children")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Lists the chain from a segment's virtual ancestor down to the segment itself, one row per
    ''' level. The filters select the starting segment, and only the first matching row is used. A
    ''' recursive query then collects that segment's ancestor links, and the chain is walked
    ''' downward from the virtual ancestor into a segment table built here.
    ''' </summary>
    Public Function q_belmemex_parents_by_segment(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer


        Dim sql_str As String = ""
        Dim where_clause As String = ""
        Dim current_segment As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim ds As New DataSet

        ' The result table is built by hand with five text columns. Rows are added to Tables(0),
        ' which is this table only when return_dataset arrives empty.
        return_dataset.Tables.Add(New DataTable("segment"))
        return_dataset.Tables(0).Columns.Add("segment_site")
        return_dataset.Tables(0).Columns.Add("segment_uuid")
        return_dataset.Tables(0).Columns.Add("user_tag_ident")
        return_dataset.Tables(0).Columns.Add("is_virtual")
        return_dataset.Tables(0).Columns.Add("segment_level")

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    Case "SEGMENT_SITE"
                        where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "

                    Case Else
                        ' Unknown keys are taken as segment column names; SEGMENT_SITE goes
                        ' through segment_on_site.
                        where_clause = where_clause & "segment." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                End Select

            End If

        Next


        ' The WHERE keyword is written unconditionally, so at least one non-empty filter other
        ' than COUNT_ONLY has to be given.
        sql_str = "select segment_on_site.site_code, segment.segment_uuid,segment.user_tag_ident,segment.is_virtual from segment  left join segment_on_site on segment.segment_UUID=segment_on_site.segment_UUID  where " & ClsUtil.removeLastAndORInString(where_clause) & " and (segment.rstat_type_code) = 1"
        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        da.SelectCommand = sql_cmd
        da.Fill(ds, "segments")

        If ds.Tables(0).Rows.Count > 0 Then
            Dim level As Integer = 0
            ' Only the first row of the starting-segment query is used, even when the filters
            ' match several segments.
            Dim site_code As String = ds.Tables(0).Rows(0)("site_code")
            Dim user_tag_ident As String = ds.Tables(0).Rows(0)("user_tag_ident")
            Dim is_virtual As String = ds.Tables(0).Rows(0)("is_virtual")
            current_segment = ds.Tables(0).Rows(0)("segment_uuid").ToString()
            ' A starting segment whose is_virtual is "1" gets no rows at all; the walk runs only
            ' for non-virtual segments.
            If is_virtual <> "1" Then


                ds = New DataSet()
                ' The recursive CTE starts with the link whose child is the starting segment. It
                ' then keeps adding links whose child is the previous link's parent, so each row
                ' is one parent/child pair on the way up. Each row carries the child's tag and
                ' site, plus the parent's is_virtual as is_parent_virtual.
                sql_str = "with parent_segments as ( select segment_child.segment_UUID,segment_child.child_segment_UUID from segment_child where child_segment_uuid ='" & current_segment & "'  union all  select c.segment_UUID,c.child_segment_UUID from segment_child c join parent_segments p on p.segment_UUID = c.child_segment_UUID ) select parent_segments.*,segment.user_tag_ident as user_tag_ident,segment_on_site.site_code as segment_site,segment_2.is_virtual as is_parent_virtual from parent_segments left join segment on segment.segment_UUID=parent_segments.child_segment_UUID left join segment_on_site on segment.segment_UUID=segment_on_site.segment_UUID left join segment as segment_2 on segment_2.segment_UUID=parent_segments.segment_UUID "
                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection
                da.SelectCommand = sql_cmd
                da.Fill(ds, "segments")
                Dim rv_row As DataRow
                ' The first link whose parent is virtual gives the top of the chain. That parent
                ' becomes the level-0 row, with the fixed tag "Virtual Segment" and is_virtual
                ' "1".
                Dim virtual_rows() As DataRow = ds.Tables(0).Select("is_parent_virtual='1'")
                Dim virtual_child_seg_uuid As String = ""
                If virtual_rows.Length > 0 Then
                    rv_row = return_dataset.Tables(0).NewRow()
                    virtual_child_seg_uuid = virtual_rows(0)("segment_UUID").ToString()
                    rv_row("segment_site") = virtual_rows(0)("segment_site")
                    rv_row("segment_uuid") = virtual_rows(0)("segment_UUID")
                    rv_row("user_tag_ident") = "Virtual Segment"
                    rv_row("is_virtual") = "1"
                    rv_row("segment_level") = level
                    return_dataset.Tables(0).Rows.Add(rv_row)
                End If


                level = level + 1
                ' Walks down from the virtual parent. Each step finds a link whose parent is the
                ' current id, emits that link's child at the next level, and moves to it. For
                ' links V→A and A→B with B as the start, the rows are V at level 0, A at level 1
                ' and B at level 2, and 3 is returned.
                Dim rows() As DataRow = ds.Tables(0).Select("segment_uuid='" & virtual_child_seg_uuid & "'")

                ' When several links share the current parent, only the first one found is
                ' followed.
                While rows.Length > 0

                    virtual_child_seg_uuid = rows(0)("child_segment_UUID").ToString()
                    rv_row = return_dataset.Tables(0).NewRow()
                    rv_row("segment_site") = rows(0)("segment_site")
                    rv_row("segment_uuid") = rows(0)("child_segment_UUID")
                    rv_row("user_tag_ident") = rows(0)("user_tag_ident")
                    ' Rows below the top are always marked is_virtual "0", whatever the database
                    ' holds for them.
                    rv_row("is_virtual") = "0"
                    rv_row("segment_level") = level
                    return_dataset.Tables(0).Rows.Add(rv_row)
                    level = level + 1

                    rows = ds.Tables(0).Select("segment_uuid='" & virtual_child_seg_uuid & "'")

                End While

            End If

        End If


        ' The count is that of the DataSet's first table, which is the hand-built table when the
        ' DataSet arrived empty.
        Return return_dataset.Tables(0).Rows.Count()
    End Function
    Public Function q_belmemex_segment_count(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                       Optional ByVal return_dataset As DataSet = Nothing) As Integer


        ' Counts segment rows joined to segment_on_site under the filters; no active-record term
        ' is added. Both paths use the same count(*) text. With COUNT_ONLY=1 it goes to
        ' GetCountOnly; otherwise it is filled into a segment table, where the count sits in a
        ' single row and the method returns that table's row count.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To sql_parameters.GetUpperBound(0)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "SEGMENT_SITE"
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "

                        Case Else
                            ' Unknown keys are segment column names; SEGMENT_SITE goes through the
                            ' segment_on_site join.
                            where_clause = where_clause & "segment." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                    End Select

                End If

            Next

            sql_str = "SELECT count(segment.segment_uuid) FROM segment left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "

            If where_clause <> "" Then
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)

            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                da.Fill(return_dataset, "segment")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception
            ' The caught exception is passed on to the caller.
            Throw ex

        End Try


    End Function

    ''' <summary>
    ''' Moves a child segment to a new parent inside one transaction and renumbers ordering_seq
    ''' under both parents. First the child's segment_child row is re-pointed to DEST_PARENT_ID.
    ''' Next the destination's children are renumbered, with the moved child at RELATIVE_ORD_SEQ, or
    ''' at GetNextSequentialKey's value when that key is absent. Finally the origin parent's
    ''' remaining children are renumbered 1, 2, 3 in their current order.
    ''' </summary>
    Public Function move_segment(sql_connection As System.Data.SqlClient.SqlConnection, _
                 sql_parameters(,) As Object, return_columns(,) As Object, _
                   Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String = ""
        Dim idx As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim sql_adapter As SqlClient.SqlDataAdapter
        Dim count_only As Boolean = False
        Dim child_sg_site_val As String = ""
        Dim used_seq_val_child As String = ""
        Dim sql_update_string As String
        Dim transaction1 As SqlClient.SqlTransaction = Nothing
        Dim affected_rows As Integer
        Dim where_clause_child As String = ""
        Dim where_clause_dest As String = ""
        Dim where_clause_org As String = ""
        Dim ordering_seq_val As Integer
        Dim org_parent_id As String
        Dim dest_parent_id As String
        Dim select_sql As String
        Dim ord_seq_current_val As Integer
        Dim relative_seq_val_set As Boolean = False
        Dim sql_update_sequence_command As SqlClient.SqlCommand
        Dim current_date As Date
        Dim current_date_str As String
        Dim clsDBGLobs As New clsDBGlobals
        ' A 2x2 key array for GetNextSequentialKey: row 0 holds the segment_site pair from
        ' DEST_PARENT_SITE, and row 1 holds the segment_uuid pair from DEST_PARENT_ID.
        Dim sg_ordering_seq(1, 1) As Object
        Dim child_segment_uuid As String = ""

        Dim new_segment_uuid As String = ""

        count_only = False
        dest_parent_id = ""
        org_parent_id = ""

        ' The time is taken once, converted to UTC and formatted with the "s" pattern
        ' (yyyy-MM-ddTHH:mm:ss with no offset), so every row changed in this call gets the same
        ' gmt_last_updated.
        current_date = DateTime.Now
        current_date = current_date.ToUniversalTime
        current_date_str = current_date.ToString("s")


        For idx = 0 To UBound(sql_parameters, 1)


            ' COUNT_ONLY is screened out before the switch. CHILD_SG_SITE and ORG_PARENT_SITE have
            ' empty cases and add nothing, and keys not listed are ignored.
            If UCase(RTrim(sql_parameters(idx, 0))) <> "COUNT_ONLY" Then
                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "CHILD_SG_SITE"

                        Case "CHILD_SEGMENT_UUID"
                            ' The child id is used twice: as the UPDATE filter, and below to
                            ' recognise the moved row among the destination's children.
                            where_clause_child = where_clause_child & "child_segment_uuid = '" & sql_parameters(idx, 1) & "' and "
                            child_segment_uuid = sql_parameters(idx, 1)
                        Case "DEST_PARENT_SITE"
                            sg_ordering_seq(0, 0) = "segment_site"
                            sg_ordering_seq(0, 1) = sql_parameters(idx, 1)
                        Case "DEST_PARENT_ID"
                            where_clause_dest = where_clause_dest + "segment_uuid = '" & sql_parameters(idx, 1) & "' and "
                            new_segment_uuid = sql_parameters(idx, 1)

                            sg_ordering_seq(1, 0) = "segment_uuid"
                            sg_ordering_seq(1, 1) = sql_parameters(idx, 1)


                        Case "ORG_PARENT_SITE"
                        Case "ORG_PARENT_ID"
                            where_clause_org = where_clause_org + "segment_uuid = '" & sql_parameters(idx, 1) & "' and "
                        Case "RELATIVE_ORD_SEQ"
                            ' CInt must succeed on RELATIVE_ORD_SEQ; a non-numeric value throws
                            ' here, before any transaction is opened.
                            ordering_seq_val = CInt(sql_parameters(idx, 1))
                            relative_seq_val_set = True
                    End Select


                End If
            End If

        Next

        Try

            ' BeginTransaction needs an open connection. SqlClient refuses to run a command on a
            ' connection with a pending local transaction unless the command carries that
            ' transaction, so each command below is given transaction1.
            transaction1 = sql_connection.BeginTransaction()

            If relative_seq_val_set = False Then
                ' The sequence lookup receives the transaction so that it can run on the same
                ' connection while the transaction is open.
                ordering_seq_val = clsDBGLobs.GetNextSequentialKey(sql_connection, sg_ordering_seq, "segment_child", "ordering_seq", 2, transaction1, Nothing)
            End If

            ' The child is re-pointed first. The destination query below therefore already
            ' includes it among that parent's children, and the origin query no longer does.
            where_clause_child = "Update segment_child set segment_uuid = '" & new_segment_uuid & "' where " & ClsUtil.removeLastAndORInString(where_clause_child)

            Dim sql_update_child_command = New SqlClient.SqlCommand(where_clause_child, sql_connection)
            sql_update_child_command.CommandText = where_clause_child
            sql_update_child_command.Transaction = transaction1
            sql_update_child_command.ExecuteNonQuery()

            where_clause_dest = ClsUtil.removeLastAndORInString(where_clause_dest)

            sql_str = "select * from segment_child where " + where_clause_dest + " order by ordering_seq"

            sql_adapter = New SqlClient.SqlDataAdapter(sql_str, sql_connection)
            ' SqlCommandBuilder generates the UPDATE that sql_adapter.Update uses from this
            ' single-table select; that requires segment_child to expose a primary key or unique
            ' column in the selected rows.
            Dim sql_cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(sql_adapter)

            Dim dbDataSet As New DataSet

            ' The select is enlisted in the transaction so that the fill can run under the rule
            ' above.
            sql_adapter.SelectCommand.Transaction = transaction1

            'Populate the dataset with data.
            sql_adapter.Fill(dbDataSet, "segment_child")

            Dim row As DataRow
            ord_seq_current_val = 1

            ' The moved child takes ordering_seq_val, and the others count up from 1, stepping
            ' over that value. With siblings P(1) and Q(2) and the child moved to 2, P stays 1, Q
            ' becomes 3 and the child 2. A target beyond the sibling count leaves a gap: with
            ' three siblings and target 10, they get 1, 2 and 3, and the child gets 10.
            For Each row In dbDataSet.Tables("segment_child").Rows
                If row("child_segment_uuid").ToString() = child_segment_uuid Then
                    row("ordering_seq") = ordering_seq_val
                    row("gmt_last_updated") = current_date_str
                Else
                    ' When the running number reaches the reserved slot, that sibling gets slot+1
                    ' and counting resumes after it.
                    If ord_seq_current_val = ordering_seq_val Then
                        ord_seq_current_val = ord_seq_current_val + 1
                        row("ordering_seq") = ord_seq_current_val
                        row("gmt_last_updated") = current_date_str
                        ord_seq_current_val = ord_seq_current_val + 1
                    Else

                        row("ordering_seq") = ord_seq_current_val
                        row("gmt_last_updated") = current_date_str
                        ord_seq_current_val = ord_seq_current_val + 1
                    End If
                End If
            Next

            ' The destination rows are written back before the origin parent is read, all within
            ' the same transaction.
            sql_adapter.Update(dbDataSet, "segment_child")

            ' The origin parent's children are read after the re-pointing, so the moved child is
            ' already absent and the rest close up to 1..n in their existing order.
            sql_str = "select * from segment_child where " + ClsUtil.removeLastAndORInString(where_clause_org) + " order by ordering_seq"

            sql_adapter = New SqlClient.SqlDataAdapter(sql_str, sql_connection)
            sql_cb = New SqlClient.SqlCommandBuilder(sql_adapter)

            dbDataSet = New DataSet

            sql_adapter.SelectCommand.Transaction = transaction1

            'Populate the dataset with data.
            sql_adapter.Fill(dbDataSet, "segment_child")

            ord_seq_current_val = 1

            For Each row In dbDataSet.Tables("segment_child").Rows
                row("ordering_seq") = ord_seq_current_val
                row("gmt_last_updated") = current_date_str
                ord_seq_current_val = ord_seq_current_val + 1
            Next

            sql_adapter.Update(dbDataSet, "segment_child")


            ' All three changes become visible together only when the transaction commits here.
            transaction1.Commit()

        Catch ex As Exception
            ' Rollback undoes the re-pointing and both renumberings together before the exception
            ' is passed on.
            transaction1.Rollback()
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Renumbers the children of PARENT_ID so that CHILD_SEGMENT_UUID sits at RELATIVE_ORD_SEQ,
    ''' within one transaction. It uses the same slot-skipping rule as the destination step of
    ''' move_segment, and the site keys have empty cases and add nothing.
    ''' </summary>
    Public Function reorder_segment(sql_connection As System.Data.SqlClient.SqlConnection, _
                 sql_parameters(,) As Object, return_columns(,) As Object, _
                 Optional is_internal As Boolean = False, _
                   Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String = ""
        Dim idx As Integer
        Dim sql_adapter As SqlClient.SqlDataAdapter
        Dim child_sg_site_val As String = ""
        Dim where_clause_child As String = ""
        Dim transaction1 As SqlClient.SqlTransaction = Nothing
        Dim ordering_seq_val As Integer
        Dim org_parent_id As String
        Dim select_sql As String
        Dim ord_seq_current_val As Integer
        Dim selected_segment_uuid As String
        Dim current_date As Date
        Dim current_date_str As String
        Dim dbDataSet As DataSet
        Dim row As DataRow

        org_parent_id = ""
        selected_segment_uuid = ""

        current_date = DateTime.Now
        current_date = current_date.ToUniversalTime
        current_date_str = current_date.ToString("s")


        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "CHILD_SG_SITE"

                    Case "CHILD_SEGMENT_UUID"
                        selected_segment_uuid = sql_parameters(idx, 1)
                    Case "PARENT_SITE"

                    Case "PARENT_ID"
                        where_clause_child = where_clause_child & "segment_uuid = '" & sql_parameters(idx, 1) & "' and "


                    Case "RELATIVE_ORD_SEQ"
                        ' Without RELATIVE_ORD_SEQ, ordering_seq_val stays 0. The running number
                        ' starts at 1, so no slot is skipped: the selected child gets 0 and the
                        ' others 1..n, which puts it first.
                        ordering_seq_val = CInt(sql_parameters(idx, 1))


                End Select


            End If

        Next


        Try

            transaction1 = sql_connection.BeginTransaction()

            ' PARENT_ID is needed because the WHERE keyword is always written; without it nothing
            ' would follow WHERE.
            sql_str = "select * from segment_child where " + ClsUtil.removeLastAndORInString(where_clause_child) + " order by ordering_seq"

            sql_adapter = New SqlClient.SqlDataAdapter(sql_str, sql_connection)
            ' As in move_segment, the builder derives the UPDATE from this select, so
            ' segment_child must expose a key column.
            Dim sql_cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(sql_adapter)

            dbDataSet = New DataSet

            sql_adapter.SelectCommand.Transaction = transaction1

            'Populate the dataset with data.
            sql_adapter.Fill(dbDataSet, "segment_child")

            ord_seq_current_val = 1

            ' A target inside the range shifts the later siblings. With children A(1), B(2) and
            ' C(3), moving C to 1 gives A 2, B 3 and C 1.
            For Each row In dbDataSet.Tables("segment_child").Rows
                If row("child_segment_uuid").ToString() = selected_segment_uuid Then
                    row("ordering_seq") = ordering_seq_val
                    row("gmt_last_updated") = current_date_str
                Else
                    If ord_seq_current_val = ordering_seq_val Then
                        ord_seq_current_val = ord_seq_current_val + 1
                        row("ordering_seq") = ord_seq_current_val
                        row("gmt_last_updated") = current_date_str
                        ord_seq_current_val = ord_seq_current_val + 1
                    Else

                        row("ordering_seq") = ord_seq_current_val
                        row("gmt_last_updated") = current_date_str
                        ord_seq_current_val = ord_seq_current_val + 1
                    End If
                End If
            Next

            ' Rows are written back inside the transaction; nothing is visible to others until the
            ' commit below.
            sql_adapter.Update(dbDataSet, "segment_child")

            transaction1.Commit()

        Catch ex As Exception
            ' Any failure during the read, renumbering or write rolls the whole reorder back and
            ' rethrows.
            transaction1.Rollback()
            Throw ex
        End Try


    End Function


    Public Function q_belmemex_sg_by_as_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                       sql_parameters(,) As Object, return_columns(,) As Object, _
                        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Lists segments that hold assets: asset_on_segment joined to segment, site,
        ' segment_on_site and asset. MIN_GMT and MAX_GMT bound gmt_installed inclusively on each
        ' end. Other keys are asset_on_segment columns, except SITE_CODE, whose empty case keeps
        ' it from becoming such a column.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try


            For idx = 0 To sql_parameters.GetUpperBound(0)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"

                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "SITE_CODE"

                        Case "MIN_GMT"

                            ' The bounds are compared as quoted literals, so they must be in a
                            ' form SQL Server can convert to the column's type.
                            where_clause = where_clause + "asset_on_segment.gmt_installed >= '" & sql_parameters(idx, 1) & "' and "

                        Case "MAX_GMT"

                            where_clause = where_clause + "asset_on_segment.gmt_installed <= '" & sql_parameters(idx, 1) & "' and "

                        Case Else

                            where_clause = where_clause + "asset_on_segment." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                    End Select

                End If

            Next

            If count_only = True Then
                sql_str = "SELECT count(*) "
            Else
                sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            ' INNER JOIN segment drops asset rows whose segment is missing; the site,
            ' segment_on_site and asset joins are left joins and never drop rows.
            sql_str = sql_str & " FROM asset_on_segment INNER JOIN segment ON asset_on_segment.segment_uuid =segment.segment_uuid " & _
                       "LEFT JOIN site ON site.site_code=segment.segment_site LEFT JOIN segment_on_site ON segment.segment_uuid=segment_on_site.segment_uuid " & _
                       "LEFT JOIN asset ON asset_on_segment.asset_UUID=asset.UUID "

            If where_clause <> "" Then
                sql_str = sql_str & " where " + ClsUtil.removeLastAndORInString(where_clause)

            End If

            If count_only = True Then
                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
                Return count_val
            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection
                da.SelectCommand = sql_cmd
                da.Fill(return_dataset, "segment_by_asset")
                ' The count is read from the named segment_by_asset table, so it is correct even
                ' when the DataSet already held other tables.
                Return return_dataset.Tables("segment_by_asset").Rows.Count()
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function q_belmemex_seg_using_like(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                      Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Searches segment names among segments that appear as a child. The inner join to
        ' segment_child keeps only linked segments and yields one row per link. SEGMENT_NAME
        ' becomes a contains-match, RESULTS_LIMIT above 0 adds TOP n, and SITE_ID filters through
        ' segment_on_site. Any other key is ignored, and a literal 'S' is returned in a column
        ' named type.
        Dim sql_str As String = ""
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim top_limit_str As String = ""

        Try

            For idx = 0 To sql_parameters.GetUpperBound(0)

                If sql_parameters(idx, 1) <> "" Then
                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "SEGMENT_NAME"
                            ' The name has its quotes doubled and is wrapped in %, so "Pump" gives
                            ' user_tag_ident LIKE '%Pump%'. Any % or _ in the value still acts as
                            ' a LIKE wildcard.
                            where_clause = where_clause & "segment.user_tag_ident LIKE '%" & CStr(sql_parameters(idx, 1)).Replace("'", "''") & "%' and "

                        Case "RESULTS_LIMIT"
                            ' RESULTS_LIMIT is compared as a number; 0 or a negative value leaves
                            ' the result unlimited.
                            If sql_parameters(idx, 1) > 0 Then
                                top_limit_str = " TOP " & sql_parameters(idx, 1) & " "
                            End If

                        Case "SITE_ID"
                            where_clause = where_clause & "segment_on_site.site_code = '" & sql_parameters(idx, 1) & "' and "

                    End Select

                End If

            Next

            ' TOP comes before the column list; together with ORDER BY user_tag_ident, it gives
            ' the first n names in that order.
            sql_str = "SELECT " & top_limit_str & _clsDBGlobs.BuildSelectColumns(return_columns, "") + ", 'S' AS type FROM segment " & _
            "INNER JOIN segment_child ON  segment.segment_UUID = segment_child.child_segment_UUID " & _
            "INNER JOIN segment_type ON segment.sg_db_site = segment_type.sg_db_site AND segment.sg_db_id = segment_type.sg_db_id AND segment.sg_type_code = segment_type.sg_type_code " & _
            "left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "

            If where_clause <> "" Then
                sql_str = sql_str + " where " + ClsUtil.removeLastAndORInString(where_clause)

            End If

            sql_str = sql_str + " ORDER BY segment.user_tag_ident"


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
                Return count_val
            Else

                    sql_cmd.CommandText = sql_str
                    sql_cmd.Connection = sql_connection
                    da.SelectCommand = sql_cmd
                    da.Fill(return_dataset, "q_belmemex_seg_using_like")
                    ' The count is read from the named q_belmemex_seg_using_like table rather than
                    ' Tables(0).
                    Return return_dataset.Tables("q_belmemex_seg_using_like").Rows.Count()
                End If


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function q_belmemex_app_class_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                   sql_parameters(,) As Object, return_columns(,) As Object, _
                     Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Reads ref_BelmeMex_application_class rows. Every key except COUNT_ONLY becomes an
        ' equality filter on that table, and rows are sorted by belmemex_app_class_id. Unlike the
        ' segment queries, this method and the reference-list methods after it pass True and
        ' count_val (still 0) to GetCountOnly.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If


                Else
                    where_clause = where_clause & "ref_BelmeMex_application_class." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                End If

            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM ref_BelmeMex_application_class "
        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM ref_BelmeMex_application_class "

        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then

            ' GetCountOnly's result is returned directly; count_val is never assigned from it.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)

        Else
            sql_str = sql_str & " order by ref_BelmeMex_application_class.belmemex_app_class_id"
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd

            ' Rows go to application_class_list, and the count is read from that named table.
            da.Fill(return_dataset, "application_class_list")

            Return return_dataset.Tables("application_class_list").Rows.Count()

        End If
    End Function

    Public Function q_belmemex_ref_sg_type_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                   sql_parameters(,) As Object, return_columns(,) As Object, _
                     Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Same shape for ref_belmemex_segment_type: equality filters on its columns, sorted by
        ' belmemex_sg_type_id, and stored as ref_belmemex_segment_type_list.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If

                Else
                    where_clause = where_clause & "ref_belmemex_segment_type." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                End If

            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM ref_belmemex_segment_type "
        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM ref_belmemex_segment_type "

        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then

            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)

        Else
            sql_str = sql_str & " order by ref_belmemex_segment_type.belmemex_sg_type_id"
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            da.Fill(return_dataset, "ref_belmemex_segment_type_list")
            Return return_dataset.Tables("ref_belmemex_segment_type_list").Rows.Count()
        End If
    End Function

    Public Function q_belmemex_sg_class_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                 sql_parameters(,) As Object, return_columns(,) As Object, _
                   Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Same shape for ref_belmemex_segment_class: sorted by belmemex_sg_class_id and stored as
        ' ref_belmemex_segment_class_list.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter


        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If

                Else
                    where_clause = where_clause + "ref_belmemex_segment_class." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                End If

            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM ref_belmemex_segment_class "
        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM ref_belmemex_segment_class "

        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then

            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)

        Else
            sql_str = sql_str & " order by ref_belmemex_segment_class.belmemex_sg_class_id"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            da.Fill(return_dataset, "ref_belmemex_segment_class_list")

            Return return_dataset.Tables("ref_belmemex_segment_class_list").Rows.Count()

        End If

    End Function
    Public Function q_belmemex_app_type_list(sql_connection As System.Data.SqlClient.SqlConnection, _
               sql_parameters(,) As Object, return_columns(,) As Object, _
                 Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads ref_belmemex_application_type rows with their class left-joined. The count query
        ' omits that join, but the filters only name application_type columns, so both forms
        ' accept the same keys.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter


        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If


                Else
                    where_clause = where_clause + "ref_belmemex_application_type." & sql_parameters(idx, 0) & " ='" & sql_parameters(idx, 1) & "' and "
                End If


            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM ref_belmemex_application_type "
        Else
            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM ref_belmemex_application_type  left join ref_belmemex_application_class on  ref_belmemex_application_class.belmemex_app_class_id = ref_belmemex_application_type.belmemex_app_class_id "
        End If

        If where_clause <> "" Then
            sql_str = sql_str & " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If
        If count_only = True Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)
        Else
            ' Rows are sorted by class id only, so types within one class come back in no
            ' guaranteed order.
            sql_str = sql_str & " order by ref_belmemex_application_type.belmemex_app_class_id"
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            da.Fill(return_dataset, "belmemex_app_type_list")
            Return return_dataset.Tables("belmemex_app_type_list").Rows.Count()
        End If
    End Function
    Public Function q_belmemex_icon_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                      sql_parameters(,) As Object, return_columns(,) As Object, _
                        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads icon rows from ref_belmemex_icon_blob_data with their icon type. INCLUDE_BLOB_DATA
        ' has an empty case so it never becomes a column filter; the columns returned depend only
        ' on return_columns.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim count_val As Integer
        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    Case "INCLUDE_BLOB_DATA"

                    Case Else
                        where_clause = where_clause + "ref_belmemex_icon_blob_data." & sql_parameters(idx, 0) & " ='" & sql_parameters(idx, 1) & "' and "


                End Select

            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM ref_belmemex_icon_blob_data "
        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM ref_belmemex_icon_blob_data " & _
            " left join ref_belmemex_icon_type on  ref_belmemex_icon_type.belmemex_icon_type = ref_belmemex_icon_blob_data.belmemex_icon_type "
        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then

            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)

        Else

            sql_str = sql_str & " order by ref_belmemex_icon_blob_data.belmemex_icon_id"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd

            da.Fill(return_dataset, "belmemex_icon_list")

            ' Rows go to belmemex_icon_list, and the count is read from that named table.
            Return return_dataset.Tables("belmemex_icon_list").Rows.Count()

        End If
    End Function
    Public Function q_belmemex_sg_install_as_type_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                       sql_parameters(,) As Object, return_columns(,) As Object, _
                         Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads ref_BelmeMex_sg_install_asset_type rows with inner joins to the segment class,
        ' asset type and segment type tables, so rows missing any of them are dropped. The count
        ' query reads the install table alone, without those joins.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If


                Else
                    where_clause = where_clause + "ref_BelmeMex_sg_install_asset_type." & sql_parameters(idx, 0) & " ='" & sql_parameters(idx, 1) & "' and "
                End If


            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM ref_BelmeMex_sg_install_asset_type "
        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM ref_BelmeMex_sg_install_asset_type " + _
            "INNER JOIN ref_belmemex_segment_class ON ref_BelmeMex_sg_install_asset_type.belmemex_sg_class_id = ref_belmemex_segment_class.belmemex_sg_class_id " + _
            "INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_sg_install_asset_type.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id " + _
            "INNER JOIN ref_belmemex_segment_type ON ref_BelmeMex_sg_install_asset_type.belmemex_sg_type_id = ref_belmemex_segment_type.belmemex_sg_type_id "
        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then

            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)

        Else

            ' Rows are sorted by segment type id, and are stored as
            ' belmemex_sg_install_as_type_list.
            sql_str = sql_str & " order by ref_BelmeMex_sg_install_asset_type.belmemex_sg_type_id"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd


            da.Fill(return_dataset, "belmemex_sg_install_as_type_list")

            Return return_dataset.Tables("belmemex_sg_install_as_type_list").Rows.Count()

        End If

    End Function


    Public Function q_belmemex_sg_md_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                       Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Layout-only load of belmemex_sg_model into q_belmemex_sg_md_tmp.
        Dim sql_str As String
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        sql_str = "Select * from belmemex_sg_model where 1 = 2"

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection

        da.SelectCommand = sql_cmd

        da.Fill(return_dataset, "q_belmemex_sg_md_tmp")

        Return return_dataset.Tables("q_belmemex_sg_md_tmp").Rows.Count()

    End Function

    Public Function q_belmemex_sg_network_model_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                          sql_parameters(,) As Object, return_columns(,) As Object, _
                            Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Layout-only load of belmemex_sg_network_model. Because the column list comes from
        ' return_columns, the empty table holds only the requested columns rather than the whole
        ' table.
        Dim sql_str As String = ""
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_network_model where 1=2"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            da.Fill(return_dataset, "q_belmemex_sg_network_model")

            Return return_dataset.Tables("q_belmemex_sg_network_model").Rows.Count()

        Catch ex As Exception
            Throw ex
        End Try


    End Function
    Public Function q_belmemex_sg_network_model_connect_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                        sql_parameters(,) As Object, return_columns(,) As Object, _
                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Same layout-only load for belmemex_sg_network_model_connect, limited to the requested
        ' columns.
        Dim sql_str As String = ""
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_network_model_connect where 1=2"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            da.Fill(return_dataset, "q_belmemex_sg_network_model_connect")

            Return return_dataset.Tables("q_belmemex_sg_network_model_connect").Rows.Count()

        Catch ex As Exception
            Throw ex
        End Try


    End Function

    Public Function q_belmemex_sg_network_model(sql_connection As System.Data.SqlClient.SqlConnection, _
                             sql_parameters(,) As Object, return_columns(,) As Object, _
                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads belmemex_sg_network_model rows by equality on its columns. Rows go to
        ' q_belmemex_sg_network_model, the same table name the layout-only load uses, so rows are
        ' appended when that table already exists.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If


                Else
                    where_clause = where_clause + "belmemex_sg_network_model." & sql_parameters(idx, 0) & " ='" & sql_parameters(idx, 1) & "' and "
                End If


            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM belmemex_sg_network_model "
        Else
            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_network_model "
        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)
        Else
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            da.Fill(return_dataset, "q_belmemex_sg_network_model")
            Return return_dataset.Tables("q_belmemex_sg_network_model").Rows.Count()
        End If
    End Function

    Public Function q_belmemex_sg_network_model_connect(sql_connection As System.Data.SqlClient.SqlConnection, _
                 sql_parameters(,) As Object, return_columns(,) As Object, _
                   Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads model connect rows joined to belmemex_sg_model on site and id and to
        ' ref_belmemex_segment_type on the three type keys. The inner joins keep only rows with
        ' both matches, and the row path is sorted by ordering_seq.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                If UCase(RTrim(sql_parameters(idx, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If


                Else
                    ' Filters name columns of belmemex_sg_network_model_connect only, even though
                    ' the joined tables are in scope.
                    where_clause = where_clause + "belmemex_sg_network_model_connect." & sql_parameters(idx, 0) & " ='" & sql_parameters(idx, 1) & "' and "
                End If


            End If

        Next

        If count_only = True Then
            sql_str = "SELECT count(*) FROM belmemex_sg_model INNER JOIN belmemex_sg_network_model_connect ON belmemex_sg_model.sg_model_site = belmemex_sg_network_model_connect.sg_model_site AND belmemex_sg_model.sg_model_id = belmemex_sg_network_model_connect.sg_model_id INNER JOIN ref_belmemex_segment_type ON belmemex_sg_model.sg_db_site = ref_belmemex_segment_type.sg_db_site AND belmemex_sg_model.sg_db_id = ref_belmemex_segment_type.sg_db_id AND belmemex_sg_model.sg_type_code = ref_belmemex_segment_type.sg_type_code "
        Else
            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_model " + _
            "INNER JOIN belmemex_sg_network_model_connect " + _
            "ON belmemex_sg_model.sg_model_site = belmemex_sg_network_model_connect.sg_model_site " + _
            "AND belmemex_sg_model.sg_model_id = belmemex_sg_network_model_connect.sg_model_id " + _
            "INNER JOIN ref_belmemex_segment_type " + _
            "ON belmemex_sg_model.sg_db_site = ref_belmemex_segment_type.sg_db_site " + _
            "AND  belmemex_sg_model.sg_db_id = ref_belmemex_segment_type.sg_db_id " + _
            "AND belmemex_sg_model.sg_type_code = ref_belmemex_segment_type.sg_type_code "
        End If

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        If count_only = True Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, count_val)
        Else
            sql_str = sql_str & " order by belmemex_sg_network_model_connect.ordering_seq"
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            da.Fill(return_dataset, "q_belmemex_sg_network_model_connect")
            Return return_dataset.Tables("q_belmemex_sg_network_model_connect").Rows.Count()
        End If
    End Function
    Public Function q_belmemex_md_num_tmp(sql_connection As System.Data.SqlClient.SqlConnection, _
                          sql_parameters(,) As Object, return_columns(,) As Object, _
                            Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Layout-only load of the requested columns of belmemex_sg_model_num_data into
        ' belmemex_sg_model_num.
        Dim sql_str As String = ""
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_model_num_data where 1=2"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            da.Fill(return_dataset, "belmemex_sg_model_num")

            Return return_dataset.Tables("belmemex_sg_model_num").Rows.Count()

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Public Function q_belmemex_sg_md_chr(sql_connection As System.Data.SqlClient.SqlConnection, _
                      sql_parameters(,) As Object, return_columns(,) As Object, _
                        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Layout-only load of the requested columns of belmemex_sg_model_chr_data into
        ' belmemex_sg_model_chr.
        Dim sql_str As String = ""
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_model_chr_data where 1=2"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            da.Fill(return_dataset, "belmemex_sg_model_chr")

            Return return_dataset.Tables("belmemex_sg_model_chr").Rows.Count()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function q_belmemex_sg_model_application(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Layout-only load of the requested columns of belmemex_sg_model_application into a table
        ' of the same name.
        Dim sql_str As String = ""
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM belmemex_sg_model_application where 1=2"

            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection

            da.SelectCommand = sql_cmd

            da.Fill(return_dataset, "belmemex_sg_model_application")

            Return return_dataset.Tables("belmemex_sg_model_application").Rows.Count()

        Catch ex As Exception
            Throw ex
        End Try


    End Function
    ''' <summary>
    ''' The folders above an asset (getBelmeMexAssetParentsList), one row a segment as q_belmemex_parents_by_segment gives
    ''' them for the segment the asset stands on: from the site's virtual segment down to that segment.
    ''' </summary>
    Public Function q_belmemex_parents_by_asset(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' The @asset_uuid parameter is added only when an ASSET_UUID_LIST pair is present, and the
        ' whole value is bound as one id. Callers must therefore give that key, holding a single
        ' asset id.
        Dim da As New SqlClient.SqlDataAdapter("SELECT segment_uuid FROM asset_on_segment WHERE asset_UUID = @asset_uuid AND rstat_type_code = 1", sql_connection)
        For idx As Integer = 0 To UBound(sql_parameters, 1)
            If UCase(RTrim(sql_parameters(idx, 0))) = "ASSET_UUID_LIST" Then da.SelectCommand.Parameters.AddWithValue("@asset_uuid", sql_parameters(idx, 1))
        Next
        Dim ds As New DataSet
        ' Fill without a table name stores the result in a table named Table, which is read back
        ' below as Tables(0).
        da.Fill(ds)
        ' Only the first active segment row is used; when the asset is on no active segment, an
        ' empty id is passed on.
        Dim segment_uuid As String = If(ds.Tables(0).Rows.Count > 0, ds.Tables(0).Rows(0)("segment_uuid").ToString, "")
        ' The lookup is delegated through a one-pair array keyed segment_uuid, which
        ' q_belmemex_parents_by_segment reads as a filter on a segment column.
        Return q_belmemex_parents_by_segment(sql_connection, New Object(,) {{"segment_uuid", segment_uuid}}, return_columns, return_dataset)
    End Function

    Public Function q_belmemex_parents_by_asset_list(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer


        ' For each asset on a segment, adds one row holding the segment's site, backslash-joined
        ' id and name paths built from the segment's ancestor links and ending with the segment
        ' itself, and the asset's id, name and type keys. Assets come from asset_on_segment joined
        ' to asset on the session id, to segment, and to segment_on_site. Each asset row then
        ' triggers its own recursive query.
        Dim sql_str As String = ""
        Dim where_clause As String = ""
        Dim idx As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim ds As New DataSet
        Dim ds2 As DataSet
        Dim dt_seg As New DataTable("segment")
        Dim current_segment As String
        Dim segment_site_list() As String = Nothing
        Dim asset_uuid_list() As String = Nothing
        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))

                    ' COUNT_ONLY and CURRENT_SEGMENT_ONLY have empty cases, so they are not turned
                    ' into asset_on_segment column filters.
                    Case "COUNT_ONLY"

                    Case "CURRENT_SEGMENT_ONLY"

                    Case "SEGMENT_SITE_LIST"

                        ' The site list is split on commas only; its items are not trimmed.
                        segment_site_list = sql_parameters(idx, 1).ToString.Split(","c)
                    Case "ASSET_UUID_LIST"
                        asset_uuid_list = sql_parameters(idx, 1).ToString.Split(","c)
                        ' ASSET_UUID_LIST becomes an IN list with every single quote removed from
                        ' each id, plus the active-record term, all in parentheses. "a,b" gives (
                        ' asset_on_segment.asset_UUID in ('a','b') and
                        ' asset_on_segment.rstat_type_code = 1). Ids are not trimmed, so "a, b"
                        ' looks for ' b'.
                        where_clause = where_clause & "( asset_on_segment.asset_UUID in ("
                        For uu_idx As Integer = 0 To asset_uuid_list.Length - 1
                            where_clause = where_clause & "'" & asset_uuid_list(uu_idx).Replace("'", "") & "'"
                            If uu_idx < asset_uuid_list.Length - 1 Then
                                where_clause = where_clause & ","
                            End If
                        Next
                        where_clause = where_clause & ") and  asset_on_segment.rstat_type_code = 1) and "

                    Case Else
                            where_clause = where_clause + "asset_on_segment." & sql_parameters(idx, 0) & "='" & sql_parameters(idx, 1) & "' and "

                End Select

            End If

        Next


        ' Eight text columns are created, and the table is added to return_dataset. Rows are then
        ' added to Tables(0), so the DataSet should arrive empty.
        dt_seg.Columns.Add("segment_site")
        dt_seg.Columns.Add("segment_uuid_path")
        dt_seg.Columns.Add("segment_name_path")
        dt_seg.Columns.Add("asset_UUID")
        dt_seg.Columns.Add("asset_name")
        dt_seg.Columns.Add("as_db_site")
        dt_seg.Columns.Add("as_db_id")
        dt_seg.Columns.Add("as_type_code")

        return_dataset.Tables.Add(dt_seg)

        ' The loop below reads segment_uuid, user_tag_ident, segment_site, asset_UUID,
        ' asset_user_tag_ident, as_db_site, as_db_id and as_type_code by name, so return_columns
        ' must produce exactly those column names.
        sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM asset_on_segment INNER JOIN asset ON asset.lc_active_session_id = asset_on_segment.lc_session_id INNER JOIN segment ON asset_on_segment.segment_uuid = segment.segment_uuid left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "

        If where_clause <> "" Then
            sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)

        End If


            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd

            ' One recursive query runs per asset row, so n matching assets cost n+1 database round
            ' trips.
            da.Fill(ds, "asset_on_segment")
            For Each asset_row As DataRow In ds.Tables(0).Rows

                ' ds2 is recreated on every pass so that its Tables(0) holds only this asset's
                ' links.
                ds2 = New DataSet()
                current_segment = asset_row("segment_uuid").ToString().Trim()
                ' This is the recursive CTE from q_belmemex_parents_by_segment, except that the
                ' link whose child is the asset's own segment is filtered out.
                sql_str = "with parent_segments as ( select segment_child.segment_UUID,segment_child.child_segment_UUID from segment_child where child_segment_uuid ='" & current_segment & "'  union all  select c.segment_UUID,c.child_segment_UUID from segment_child c join parent_segments p on p.segment_UUID = c.child_segment_UUID ) select parent_segments.*,segment.user_tag_ident as user_tag_ident,segment_on_site.site_code as segment_site,segment_2.is_virtual as is_parent_virtual from parent_segments left join segment on segment.segment_UUID=parent_segments.child_segment_UUID left join segment_on_site on segment.segment_UUID=segment_on_site.segment_UUID left join segment as segment_2 on segment_2.segment_UUID=parent_segments.segment_UUID where child_segment_uuid <> '" + current_segment + "'"
                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection
                da.SelectCommand = sql_cmd
                da.Fill(ds2, "asset_on_segment")

                Dim rv_row As DataRow
                rv_row = return_dataset.Tables(0).NewRow()

                Dim segment_uuid_path As String = ""
                Dim user_tag_ident_path As String = ""

                ' Links are read from last to first. Each contributes its segment_uuid and its
                ' user_tag_ident, each followed by a backslash, and the asset's own segment id and
                ' name then close both paths. A segment with no parent links therefore gets paths
                ' that are just its own id and name.
                For child_segment_idx As Integer = ds2.Tables(0).Rows.Count - 1 To 0 Step -1
                    segment_uuid_path = segment_uuid_path + ds2.Tables(0).Rows(child_segment_idx)("segment_uuid").ToString()
                    user_tag_ident_path = user_tag_ident_path + ds2.Tables(0).Rows(child_segment_idx)("user_tag_ident").ToString()
                    segment_uuid_path = segment_uuid_path + "\"
                    user_tag_ident_path = user_tag_ident_path + "\"
                Next
                segment_uuid_path = segment_uuid_path + asset_row("segment_uuid").ToString()
                user_tag_ident_path = user_tag_ident_path + asset_row("user_tag_ident").ToString()

                rv_row("segment_site") = asset_row("segment_site").ToString()
                rv_row("segment_uuid_path") = segment_uuid_path
                rv_row("segment_name_path") = user_tag_ident_path
                rv_row("asset_UUID") = asset_row("asset_UUID").ToString()
                ' asset_name is taken from asset_user_tag_ident, and the three type keys are
                ' copied into text columns without conversion.
                rv_row("asset_name") = asset_row("asset_user_tag_ident")
                rv_row("as_db_site") = asset_row("as_db_site")
                rv_row("as_db_id") = asset_row("as_db_id")
                rv_row("as_type_code") = asset_row("as_type_code")
                return_dataset.Tables(0).Rows.Add(rv_row)


            Next


        Return return_dataset.Tables(0).Rows.Count()
    End Function

    Public Function query_sg_by_sg_type(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                      Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Reads segments with their type and site, filtered by equality on segment columns;
        ' COUNT_ONLY is the only reserved key. The active-record term applies only when a filter
        ' exists, and the rows go to a table named segment.
        Dim sql_str As String
        Dim where_clause As String
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            where_clause = ""
            count_only = False

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"

                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If

                        Case Else
                            where_clause = where_clause & " segment." & sql_parameters(idx, 0) & "='" & sql_parameters(idx, 1) & "' and "


                    End Select

                End If

            Next


            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM segment LEFT OUTER JOIN segment_type ON (segment.sg_db_id = segment_type.sg_db_id) " & _
                "AND (segment.sg_db_site = segment_type.sg_db_site) " & _
                "AND (segment.sg_type_code = segment_type.sg_type_code) left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "


            If where_clause <> "" Then
                ' Each term keeps its trailing ' and ', and the active-record term is appended
                ' directly after them, so no trimming call is needed. A key sg_type_code with
                ' value 7 gives where  segment.sg_type_code='7' and  segment.rstat_type_code = 1.
                sql_str += " where " + where_clause + " segment.rstat_type_code = 1"

            End If

            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                da.Fill(return_dataset, "segment")

                Return return_dataset.Tables(0).Rows.Count()

            End If


        Catch ex As Exception
            ' A bare Throw passes the exception on with its original stack trace.
            Throw
        End Try


    End Function


    '*******************************************************************************************
    ' If query doesn't bring back data it always returns the data structure definition
    Public Function q_belmemex_segment_history_info(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Reads event_history rows for segments, joined to segment, segment_on_site, the event
        ' type table and agent. The WHERE text starts with event_history.entity_type=1, so even an
        ' unfiltered call is limited to that entity type and always writes a WHERE clause. The
        ' exception is STRUCTURE_ONLY=1, which replaces the query with a layout-only one.
        Dim sql_str As String
        Dim where_clause As String = "event_history.entity_type=1 and "
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If

                        Case "STRUCTURE_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                structure_only = True
                            End If

                        Case Else
                            ' Unknown keys are event_history column names, compared with the
                            ' quoted value.
                            where_clause = where_clause & "event_history." & sql_parameters(idx, 0) & "='" & sql_parameters(idx, 1) & "' and "
                    End Select

                End If

            Next
            ' STRUCTURE_ONLY takes priority over COUNT_ONLY for the SQL text, but with both set
            ' the layout query is still sent to GetCountOnly.
            If structure_only = True Then
                sql_str = "Select * from event_history WHERE 1=2"
            Else
                If count_only = True Then
                    ' The count form reads event_history alone; the filters name only
                    ' event_history columns, so both forms accept the same keys.
                    sql_str = "Select count(*) from event_history"
                Else
                    sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM event_history left join segment on segment.segment_UUID=event_history.entity_UUID left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID left join ref_belmemex_event_history_event_type on ref_belmemex_event_history_event_type.event_type_uuid = event_history.event_type_uuid left join agent on event_history.agent_uuid = agent.agent_uuid "
                End If

                If where_clause <> "" Then
                    sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
                End If
            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' Rows go to q_belmemex_event_history, and the count comes from the DataSet's
                ' first table.
                da.Fill(return_dataset, "q_belmemex_event_history")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception

        End Try

    End Function
    '*******************************************************************************************

    ' If query doesn't bring back data it always returns the data structure definition
    Public Function q_belmemex_event_history(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Same shape as the segment history query, but without the entity_type seed or the segment
        ' joins. It reads event_history with its event type, so with no filters every event row is
        ' returned.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If

                        Case "STRUCTURE_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                structure_only = True
                            End If

                        Case Else
                            where_clause = where_clause & "event_history." & sql_parameters(idx, 0) & "='" & sql_parameters(idx, 1) & "' and "


                    End Select
                End If

            Next
            If structure_only = True Then
                ' With STRUCTURE_ONLY=1 the filters are dropped and only the layout of
                ' event_history is loaded.
                sql_str = "Select * from event_history WHERE 1=2"
            Else
                If count_only = True Then
                    sql_str = "Select count(*) from event_history"
                Else
                    sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM event_history left join ref_belmemex_event_history_event_type on event_history.event_type_UUID= ref_belmemex_event_history_event_type.event_type_UUID "
                End If

                If where_clause <> "" Then
                    sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
                End If
            End If


            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                da.Fill(return_dataset, "q_belmemex_event_history")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function q_belmemex_segment_connection_info(sql_connection As System.Data.SqlClient.SqlConnection, _
                            sql_parameters(,) As Object, return_columns(,) As Object, _
                              Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Collects everything linked to a segment as one distinct row set. This covers site,
        ' drive, channel with its asset type, installed assets with their asset type, EAM link and
        ' EAM, schedule, and the latest EAM configuration history. Named keys map to fixed
        ' columns, while any other key is inserted as given, so it must be an unambiguous or
        ' table-qualified column name.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        Try

            For idx = 0 To UBound(sql_parameters, 1)

                If sql_parameters(idx, 1) <> "" Then

                    Select Case UCase(RTrim(sql_parameters(idx, 0)))

                        Case "COUNT_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                count_only = True
                            End If
                        Case "STRUCTURE_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                structure_only = True
                            End If
                        Case "EAM_LINKED_ONLY"
                            If sql_parameters(idx, 1) = 1 Then
                                ' EAM_LINKED_ONLY=1 keeps only segments that have a row in
                                ' eam_on_segment; other values add nothing.
                                where_clause = where_clause & "eam_on_segment.eam_uuid is not null and "
                            End If
                        Case "EAM_UUID"
                            where_clause = where_clause & "eam_on_segment.eam_uuid='" & sql_parameters(idx, 1) & "' and "

                        Case "SEGMENT_UUID"
                            where_clause = where_clause & "segment.segment_uuid='" & sql_parameters(idx, 1) & "' and "
                        Case "SEGMENT_SITE"
                            where_clause = where_clause & "segment_on_site.site_code='" & sql_parameters(idx, 1) & "' and "
                        Case "ASSET_UUID"
                            where_clause = where_clause & "asset_on_segment.asset_uuid='" & sql_parameters(idx, 1) & "' and "

                        Case "SCHED_CONFIG_UUID"

                            where_clause = where_clause & "eam_schedule_on_segment.sched_config_uuid='" & sql_parameters(idx, 1) & "' and "

                        Case Else
                            where_clause = where_clause & sql_parameters(idx, 0) & "='" & sql_parameters(idx, 1) & "' and "

                    End Select
                End If


            Next

            ' For each eam_uuid and segment_uuid, the derived table keeps the
            ' eam_configuration_history row with the greatest gmt_last_updated; rows tied on that
            ' time are all kept. DISTINCT folds rows repeated by the many left joins only when
            ' every selected column matches.
            sql_str = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") + ", case when segment.sg_db_site = '0000000000000000' then 1 else 0 end as is_segment  FROM segment " & _
                "left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID " & _
                "left join drive_on_segment on segment.segment_UUID= drive_on_segment.segment_UUID " & _
                "left join channel_on_segment on channel_on_segment.segment_UUID=segment.segment_UUID " & _
                "left join asset_on_segment on asset_on_segment.segment_UUID=segment.segment_UUID  " & _
                "left join asset on asset_on_segment.asset_UUID=asset.UUID  " & _
                 "left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.as_db_site=asset.as_db_site and ref_BelmeMex_asset_type.as_db_id=asset.as_db_id and ref_BelmeMex_asset_type.as_type_code=asset.as_type_code " & _
                 "left join eam_on_segment on eam_on_segment.segment_UUID=segment.segment_UUID " & _
                 "left join eam on eam.uuid=eam_on_segment.eam_uuid " & _
                 "left join channel on channel_on_segment.channel_uuid=channel.uuid " & _
                "left join ref_BelmeMex_asset_type as channel_ref_BelmeMex_asset_type on channel_ref_BelmeMex_asset_type.belmemex_as_type_id=channel.belmemex_as_type_id " & _
                "left join eam_schedule_on_segment on segment.segment_UUID=eam_schedule_on_segment.segment_UUID " & _
                " left join (  select eam_configuration_history.uuid as config_uuid, eam_configuration_history.eam_uuid, " & _
                "     eam_configuration_history.segment_uuid,eam_configuration_history.gmt_last_updated " & _
                "  from eam_configuration_history " & _
                "  inner join (  " & _
                "   select eam_uuid,segment_uuid, max(gmt_last_updated) as gmt_updated  " & _
                "   from eam_configuration_history  " & _
                "   group by eam_uuid, segment_uuid) t on t.gmt_updated=eam_configuration_history.gmt_last_updated and     " & _
                        "t.eam_uuid=eam_configuration_history.eam_uuid and  t.segment_uuid=eam_configuration_history.segment_uuid ) eam_configuration_history on eam_configuration_history.eam_uuid=eam_on_segment.eam_uuid and eam_configuration_history.segment_uuid=eam_on_segment.segment_uuid "

            ' With STRUCTURE_ONLY=1 the filters are dropped and WHERE 1=2 returns no rows; the
            ' FROM text already ends with a space, so none is added.
            If structure_only = True Then
                sql_str += "WHERE 1=2"
            Else
                If where_clause <> "" Then
                    sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
                End If
            End If

            If count_only = True Then

                count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)

                Return count_val

            Else

                sql_cmd.CommandText = sql_str
                sql_cmd.Connection = sql_connection

                da.SelectCommand = sql_cmd

                ' Rows go to q_belmemex_segment_connection_info, and the count is read from the
                ' DataSet's first table.
                da.Fill(return_dataset, "q_belmemex_segment_connection_info")

                Return return_dataset.Tables(0).Rows.Count()

            End If

        Catch ex As Exception
            Throw
        End Try

    End Function
    Public Function q_belmemex_segment_meas_location(sql_connection As System.Data.SqlClient.SqlConnection, _
                     sql_parameters(,) As Object, return_columns(,) As Object, _
                      Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Reads segment_meas_location rows by equality on its columns. Here STRUCTURE_ONLY
        ' combines with COUNT_ONLY by appending where 1=2 to whichever form was chosen.
        Dim sql_str As String = ""
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False

        For idx = 0 To UBound(sql_parameters, 1)

            If sql_parameters(idx, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(idx, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx, 1) = 1 Then
                            structure_only = True
                        End If
                    Case Else
                        where_clause = where_clause + "segment_meas_location." & sql_parameters(idx, 0) & "='" & sql_parameters(idx, 1) & "' and "
                End Select
            End If
        Next

        If count_only = True Then
            sql_str = "Select count(*) FROM  segment_meas_location "
        Else
            sql_str = "Select " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM  segment_meas_location "
        End If

        If structure_only = True Then
            ' The layout-only condition replaces the filters rather than adding to them.
            sql_str = sql_str + " where 1=2 "
        Else
            If where_clause <> "" Then
                sql_str += " where " + ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If

        If count_only = True Then
            count_val = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
            Return count_val
        Else
            sql_cmd.CommandText = sql_str
            sql_cmd.Connection = sql_connection
            da.SelectCommand = sql_cmd
            da.Fill(return_dataset, "q_belmemex_segment_meas_location")
            Return return_dataset.Tables(0).Rows.Count()
        End If
    End Function
    Public Function q_belmemex_channel_on_segment(sql_connection As System.Data.SqlClient.SqlConnection, _
                         sql_parameters(,) As Object, return_columns(,) As Object, _
                         Optional ByVal return_dataset As DataSet = Nothing) As Integer


        ' Reads channel_on_segment rows by equality on its columns, or only its empty layout when
        ' STRUCTURE_ONLY=1. Every call fills return_dataset and returns the first table's row
        ' count.
        Dim sql_str As String
        Dim where_clause As String = ""
        Dim count_val As Integer
        Dim idx As Integer
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim sql_cmd As New SqlClient.SqlCommand
        Dim da As New SqlClient.SqlDataAdapter

        For idx = 0 To UBound(sql_parameters, 1)

            Select Case UCase(RTrim(sql_parameters(idx, 0)))

                Case "COUNT_ONLY"
                    If sql_parameters(idx, 1) = 1 Then
                        count_only = True
                    End If
                Case "STRUCTURE_ONLY"
                    If sql_parameters(idx, 1) = 1 Then
                        structure_only = True
                    End If
                Case Else
                    ' Only filter keys need a non-empty value here; flag keys are examined
                    ' whatever their value.
                    If sql_parameters(idx, 1) <> "" Then
                        where_clause = where_clause + "channel_on_segment." & sql_parameters(idx, 0) & " = '" & sql_parameters(idx, 1) & "' and "
                    End If

            End Select

        Next

        If structure_only = True Then
            sql_str = "Select * from channel_on_segment where 1 = 2"
        Else

            sql_str = "SELECT " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM channel_on_segment "

            If where_clause <> "" Then
                sql_str = sql_str & " where " + ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If


        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        da.SelectCommand = sql_cmd
        ' Rows go to q_belmemex_channel_on_segment; the count comes from the DataSet's first
        ' table.
        da.Fill(return_dataset, "q_belmemex_channel_on_segment")

        Return return_dataset.Tables(0).Rows.Count()

    End Function

End Class
End Namespace

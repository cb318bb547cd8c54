' Builds and runs read-only SQL Server SELECT statements over asset data: assets on segments,
' numeric asset data, assets by mtap id, asset type options and drive-on assets. Each public query
' takes a two-column array of name/value pairs and turns each non-empty pair into an equality
' condition through AsQryColumn and AsQryText. All but q_ref_asset_type_options treat COUNT_ONLY
' and STRUCTURE_ONLY as switches rather than filters. The gathered conditions pass through
' ClsUtil.removeLastAndORInString and are appended after " where ". The finished string goes
' either to _clsDBGlobs.GetCountOnly, whose result is returned, or to a SqlDataAdapter that fills
' the caller's DataSet under a fixed table name, and that table's row count is returned.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBAssetQrys

    ''' <summary>
    ''' Wraps a parameter name as a bracketed SQL Server identifier: surrounding spaces are trimmed
    ''' and each ] is doubled so it stays inside the brackets, e.g. " site]code " becomes
    ''' [site]]code].
    ''' </summary>
    Private Function AsQryColumn(ByVal name As Object) As String
        Return "[" & Trim(CStr(name)).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Quotes a value as a T-SQL string literal by doubling each single quote, e.g. it's becomes
    ''' 'it''s'; numeric values are quoted too, so 5 is emitted as '5'.
    ''' </summary>
    Private Function AsQryText(ByVal value As Object) As String
        Return "'" & CStr(value).Replace("'", "''") & "'"
    End Function


    ''' <summary>
    ''' Lists assets placed on segments, filtering only on asset_on_segment columns. With COUNT_ONLY
    ''' set to 1 it returns GetCountOnly's result; otherwise it fills the "asset" table of
    ''' return_dataset, so that path needs a real DataSet rather than the default Nothing.
    ''' </summary>
    Public Function query_as_by_site_code(ByVal sql_connection As SqlConnection,
                           ByVal sql_parameters As Object(,),
                           ByVal return_columns As Object(,),
                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim i As Integer
        Dim count_only As Boolean
        Dim sql_qstring As String
        Dim structure_only As Boolean
        Dim sql_by As String = ""
        Dim Count_Cnt As Integer

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        Try
            'build the where clause
            For i = 0 To sql_parameters.GetUpperBound(0)
                ' Entries with an empty value are skipped entirely, so blanking a value turns off
                ' that filter or switch.
                If (sql_parameters(i, 1) <> "") Then
                    ' Names match case-insensitively once trailing spaces are removed, so
                    ' "count_only  " selects the COUNT_ONLY case.
                    Select Case UCase(RTrim(sql_parameters(i, 0)))
                        Case "COUNT_ONLY"
                            ' The late-bound comparison converts the value to a number, so "1" and
                            ' 1 both set the switch, any other number leaves it off, and a
                            ' non-numeric string such as "yes" throws.
                            If (sql_parameters(i, 1) = 1) Then
                                count_only = True
                            End If
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(i, 1) = 1) Then
                                structure_only = True
                            End If
                            Continue For

                        Case Else
                            ' Every other name becomes an equality test on that column of
                            ' asset_on_segment, e.g. (site_code, A1) appends
                            ' asset_on_segment.[site_code]='A1' and , each fragment ending in "
                            ' and " so the next condition can follow.
                            sql_by = sql_by & "asset_on_segment." & AsQryColumn(sql_parameters(i, 0)) & "=" & AsQryText(sql_parameters(i, 1)) & " and "
                    End Select
                End If
            Next i

            'this is for the count version
            If count_only Then
                ' The count reuses the same FROM and WHERE text, so it counts joined rows, which
                ' can exceed the number of segment assets when ref_asset_type_options holds
                ' several rows for one type.
                sql_qstring = "Select count(*) "
            Else

                'count_only = False BEGIN

                sql_qstring = "SELECT " &
                _clsDBGlobs.BuildSelectColumns(return_columns, "")

                'count_only = False END

            End If 'count_only = True

            ' The ON at the end of the ref_BelmeMex_asset_class line closes a nested join group
            ' opened after RIGHT OUTER JOIN, so model and asset_model are right-joined onto the
            ' whole group and every group row survives without a model. Inside the group,
            ' asset_on_segment is right-joined and so kept, but the inner joins to the two
            ' ref_BelmeMex tables drop rows whose asset has no matching asset_type.
            sql_qstring = sql_qstring &
                " FROM model INNER JOIN asset_model ON model.model_db_site = asset_model.model_db_site AND model.model_db_id = asset_model.model_db_id AND model.model_id = asset_model.model_id " &
            "RIGHT OUTER JOIN health_level_type " &
            "     INNER JOIN  asset ON health_level_type.health_lev_type_code=asset.lc_health_level_id " &
            "     RIGHT OUTER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " &
            "     LEFT OUTER JOIN as_readiness_type ON asset.asr_db_id = as_readiness_type.asr_db_id AND asset.asr_db_site = as_readiness_type.asr_db_site AND asset.asr_type_code = as_readiness_type.asr_type_code " &
            "     LEFT OUTER JOIN asset_type ON asset.as_db_id = asset_type.as_db_id AND asset.as_db_site = asset_type.as_db_site AND asset.as_type_code = asset_type.as_type_code " &
            "     INNER JOIN ref_BelmeMex_asset_type ON asset_type.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset_type.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset_type.as_type_code = ref_BelmeMex_asset_type.as_type_code " &
            "     INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id ON asset_model.asset_UUID = asset.UUID " &
            "LEFT OUTER JOIN manufacturer ON asset.lc_manu_id = manufacturer.lc_manu_id " &
            "left join ref_asset_type_options on ref_asset_type_options.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id "

            If structure_only Then
                ' 1 = 2 is never true, so no rows come back but Fill still creates the table with
                ' the selected columns; it overrides every filter, and with COUNT_ONLY it gives a
                ' count query over no rows.
                sql_qstring = sql_qstring & " where 1 = 2"
            Else
                ' Add the where clause
                If sql_by <> "" Then
                    sql_qstring = sql_qstring & " where " & ClsUtil.removeLastAndORInString(sql_by)
                End If
            End If

            If count_only Then
                ' This returns before any DataSet work, so return_dataset is left untouched and
                ' may be Nothing on this path.
                Count_Cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql_qstring, False, 0L)
                Return Count_Cnt
            Else

                ' Set up the select query

                sql_cmd.CommandText = sql_qstring
                sql_cmd.Connection = sql_connection
                sql_adapter.SelectCommand = sql_cmd
                ' Fill opens the connection if it is closed and closes it afterwards, and adds
                ' rows to a table named asset; rows already in an existing asset table stay and
                ' are counted below.
                sql_adapter.Fill(return_dataset, "asset")

                ' This counts the "asset" table filled above, read by name.
                Return return_dataset.Tables("asset").Rows.Count

            End If

        Catch myException As Exception
            Throw myException
        End Try
    End Function
    ''' <summary>
    ''' Reads asset_num_data rows, with switches and return value following the same pattern as
    ''' query_as_by_site_code and the table filled as asset_num_data. The UUID key maps to the
    ''' asset_UUID column instead of a column literally named UUID.
    ''' </summary>
    Public Function query_as_num_data_by_asset_id(ByVal sql_connection As SqlConnection,
                       ByVal sql_parameters As Object(,),
                       ByVal return_columns As Object(,),
                       Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim index As Integer
        Dim sql_qstring As String
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim sql_where As String = ""
        Dim Count_Cnt As Integer

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        Try

            For index = 0 To sql_parameters.GetUpperBound(0)
                If (sql_parameters(index, 1) <> "") Then
                    Select Case UCase(RTrim(sql_parameters(index, 0)))
                        Case "COUNT_ONLY"
                            If (sql_parameters(index, 1) = 1) Then
                                count_only = True
                            End If
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(index, 1) = 1) Then
                                structure_only = True
                            End If
                            Continue For
                        Case "UUID"
                            ' e.g. (uuid, ab-12) appends asset_num_data.asset_UUID = 'ab-12' and ;
                            ' two UUID entries would both have to match, so they return no rows
                            ' unless they are equal.
                            sql_where &= "asset_num_data.asset_UUID = " & AsQryText(sql_parameters(index, 1)) & " and "
                            Continue For

                        Case Else
                            sql_where = sql_where & "asset_num_data." &
                                        AsQryColumn(sql_parameters(index, 0)) & "=" &
                                        AsQryText(sql_parameters(index, 1)) & " and "
                    End Select
                End If
            Next index

            ' ------------complete the select statement-------------
            If (count_only = True) Then
                ' With no joins, this count equals the number of matching asset_num_data rows.
                sql_qstring = "SELECT " &
                              "count(*)" &
                              " FROM asset_num_data "
            Else
                sql_qstring = "SELECT " &
                          _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                              " FROM asset_num_data "

            End If

            If structure_only Then
                ' The always-false condition yields an empty result that still carries the
                ' selected columns.
                sql_qstring = sql_qstring & " where 1 = 2"
            Else
                If sql_where <> "" Then
                    sql_qstring = sql_qstring & " where " & ClsUtil.removeLastAndORInString(sql_where)
                End If
            End If

            If count_only = True Then
                Count_Cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql_qstring, False, 0L)
                Return Count_Cnt
            Else
                ' Get a Sql Cmd object and then put the select statement into it
                ' Finally, create a sql_data_adapter and put the object into it
                ' and fill in the return DataSet, then return the number of rows.
                ' --------------------------------------------------------

                sql_cmd.CommandText = sql_qstring
                sql_cmd.Connection = sql_connection
                sql_adapter.SelectCommand = sql_cmd
                sql_adapter.Fill(return_dataset, "asset_num_data")

                ' This assumes the DataSet held no tables before the fill.
                Return return_dataset.Tables(0).Rows.Count

            End If

        Catch myException As Exception
            Throw myException
        End Try
    End Function

    ''' <summary>
    ''' Lists asset rows by lc_mtap_id. Only MTAP_ID adds a condition; other names fall through the
    ''' Select, which has no Case Else, and are ignored, so without MTAP_ID every asset row is
    ''' returned.
    ''' </summary>
    Public Function q_belmemex_asset_list_by_mtap_id(ByVal sql_connection As SqlConnection,
                        ByVal sql_parameters As Object(,),
                        ByVal return_columns As Object(,),
                        Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim i As Integer
        Dim count_only As Boolean
        Dim sql_qstring As String
        Dim structure_only As Boolean
        Dim sql_by As String = ""
        Dim Count_Cnt As Integer

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        Try
            'build the where clause
            For i = 0 To sql_parameters.GetUpperBound(0)
                If (sql_parameters(i, 1) <> "") Then
                    Select Case UCase(RTrim(sql_parameters(i, 0)))
                        Case "COUNT_ONLY"
                            If (sql_parameters(i, 1) = 1) Then
                                count_only = True
                            End If
                            Continue For
                        Case "STRUCTURE_ONLY"
                            If (sql_parameters(i, 1) = 1) Then
                                structure_only = True
                            End If
                            Continue For
                        Case "MTAP_ID"
                            ' e.g. (MTAP_ID, 7) appends asset.lc_mtap_id = '7' followed by a
                            ' space.
                            sql_by &= "asset.lc_mtap_id = " & AsQryText(sql_parameters(i, 1)) & " "
                            Continue For
                    End Select
                End If
            Next i

            'this is for the count version
            If count_only Then
                sql_qstring = "SELECT " &
                              "count(*)" &
                              " FROM asset "
            Else

                sql_qstring = "SELECT " &
                                  _clsDBGlobs.BuildSelectColumns(return_columns, "") &
                                  " FROM asset "

            End If 'count_only = True

            If structure_only Then
                sql_qstring = sql_qstring & " where 1 = 2"
            Else
                ' Add the where clause
                If sql_by <> "" Then
                    sql_qstring = sql_qstring & " where " & ClsUtil.removeLastAndORInString(sql_by)
                End If
            End If

            If count_only Then
                Count_Cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql_qstring, False, 0L)
                Return Count_Cnt
            Else

                ' Set up the select query

                sql_cmd.CommandText = sql_qstring
                sql_cmd.Connection = sql_connection
                sql_adapter.SelectCommand = sql_cmd
                ' The DataSet table is named after the method, and the count below reads it back
                ' by that same name.
                sql_adapter.Fill(return_dataset, "q_belmemex_asset_list_by_mtap_id")

                Return return_dataset.Tables("q_belmemex_asset_list_by_mtap_id").Rows.Count

            End If

        Catch myException As Exception
            Throw myException
        End Try
    End Function
    ''' <summary>
    ''' Lists asset type options. Type keys filter on ref_BelmeMex_asset_type, ASSET_UUID filters on
    ''' asset, and every other name filters on ref_asset_type_options.
    ''' </summary>
    Public Function q_ref_asset_type_options(ByVal sql_connection As SqlConnection,
                          ByVal sql_parameters As Object(,),
                          ByVal return_columns As Object(,),
                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_qstring As String
        Dim sql_where As String = ""

        Dim index As Integer
        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        ' Set only by ASSET_UUID; it decides below whether asset is joined, because the asset.uuid
        ' condition names a table that is otherwise absent from FROM.
        Dim segmemt_table As Boolean = False
        ' UBound without a dimension argument gives the first dimension's upper bound, so this
        ' walks the same rows as GetUpperBound(0) elsewhere.
        For index = 0 To UBound(sql_parameters)
            If (sql_parameters(index, 1) <> "") Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))

                    Case "AS_DB_SITE",
                        "AS_DB_ID",
                        "AS_TYPE_CODE"
                        sql_where = sql_where & "ref_BelmeMex_asset_type." &
                                    AsQryColumn(sql_parameters(index, 0)) & "=" &
                                    AsQryText(sql_parameters(index, 1)) & " and "
                    Case "ASSET_UUID"
                        sql_where &= "asset.uuid=" &
                                            AsQryText(sql_parameters(index, 1)) & " and "
                        segmemt_table = True
                    ' COUNT_ONLY is consumed here so it never becomes a column filter; this method
                    ' has no count branch and always fills rows.
                    Case "COUNT_ONLY"
                        If (sql_parameters(index, 1) = 1) Then
                        End If
                        Continue For
                    Case Else
                        sql_where = sql_where & "ref_asset_type_options." &
                                    AsQryColumn(sql_parameters(index, 0)) & "=" &
                                    AsQryText(sql_parameters(index, 1)) & " and "
                End Select
            End If
        Next index

        ' ref_asset_type_options is the left side, so when no type key is given, options with no
        ' ref_BelmeMex_asset_type row are still listed with NULL type columns.
        sql_qstring = "SELECT " &
               _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from ref_asset_type_options left join ref_BelmeMex_asset_type on ref_asset_type_options.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id "

        If segmemt_table Then
            ' Joining on the three type key columns links each asset to its type's options, so
            ' with ASSET_UUID ab-12 the result holds the options of that asset's type.
            sql_qstring &= "left join asset on asset.as_db_site = ref_BelmeMex_asset_type.as_db_site and asset.as_db_id = ref_BelmeMex_asset_type.as_db_id and  asset.as_type_code = ref_BelmeMex_asset_type.as_type_code "
        End If
        If sql_where <> "" Then

            sql_qstring = sql_qstring & " where " & ClsUtil.removeLastAndORInString(sql_where)

        End If

        sql_cmd.CommandText = sql_qstring
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd


        ' With no Try block here, connection and SQL errors pass straight from Fill to the caller.
        sql_adapter.Fill(return_dataset, "ref_asset_type_options")

        Return return_dataset.Tables("ref_asset_type_options").Rows.Count

    End Function

    ''' <summary>
    ''' Reads drive_on_asset rows filtered on any of its columns, taking the same COUNT_ONLY and
    ''' STRUCTURE_ONLY switches as the other queries.
    ''' </summary>
    Public Function q_drive_on_asset(ByVal sql_connection As SqlConnection,
                          ByVal sql_parameters As Object(,),
                          ByVal return_columns As Object(,),
                          Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_qstring As String
        Dim sql_where As String = ""
        Dim index As Integer
        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False
        Dim Count_Cnt As Integer

        For index = 0 To UBound(sql_parameters)
            If (sql_parameters(index, 1) <> "") Then
                Select Case UCase(RTrim(sql_parameters(index, 0)))
                    Case "COUNT_ONLY"
                        If (sql_parameters(index, 1) = 1) Then
                            count_only = True
                        End If
                        Continue For
                    Case "STRUCTURE_ONLY"
                        If (sql_parameters(index, 1) = 1) Then
                            structure_only = True
                        End If
                        Continue For
                    Case Else
                        sql_where = sql_where & "drive_on_asset." &
                                        AsQryColumn(sql_parameters(index, 0)) & "=" &
                                        AsQryText(sql_parameters(index, 1)) & " and "
                End Select
            End If
        Next index
        ' The select list is built even when COUNT_ONLY is set, so GetCountOnly receives this
        ' column query rather than a count(*) statement.
        sql_qstring = "SELECT " &
               _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from drive_on_asset "
        ' ElseIf gives STRUCTURE_ONLY precedence: every filter is dropped whenever it is set.
        If structure_only Then
            sql_qstring = sql_qstring & " where 1 = 2"
        ElseIf sql_where <> "" Then
            sql_qstring = sql_qstring & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If

        If count_only Then
            Count_Cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql_qstring, False, 0L)
            Return Count_Cnt
        Else
            sql_cmd.CommandText = sql_qstring
            sql_cmd.Connection = sql_connection
            sql_adapter.SelectCommand = sql_cmd
            ' Fill adds to an existing drive_on_asset table, so the returned count includes rows
            ' that were already there.
            sql_adapter.Fill(return_dataset, "drive_on_asset")

            Return return_dataset.Tables("drive_on_asset").Rows.Count

        End If
    End Function
End Class

End Namespace

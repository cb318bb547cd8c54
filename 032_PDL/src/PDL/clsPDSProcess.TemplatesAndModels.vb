' Assembles DataSets of asset, segment and model template data and related lookup lists for
' clsPDSProcess, plus one routine that inserts a model. Most methods look up a named query
' definition in level_2_qry_xml with getQueryInfoFromXML, run it through one of the _clsDB*
' helpers on a connection from initializeConnection, and merge each result into a single DataSet
' returned to the caller. The "By…" methods work in two stages: a first query finds a record, its
' first row supplies three identifying values, and those become a fresh parameter list for
' getAssetTemplate or getSegmentTemplate. Parameters travel as two-dimensional string arrays whose
' rows hold a name, a value and a third entry. createModel goes the other way, adding table
' schemas to a caller's DataSet and passing it to _clsDBGlobals.InsertModel.
Option Strict Off
Option Explicit On

Imports belmemex.util

Imports System.Xml
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsPDSProcess

    ''' <summary>
    ''' Reads the rows of one table whose filter column equals segment_uuid, or only their count,
    ''' into a new DataSet under a table named table_name, inside the caller's connection and
    ''' transaction. pending_only and gmt_last_updated narrow the rows further.
    ''' </summary>
    Private Function getRawSegmentTable(ByVal sql_conn As SqlConnection,
                                          ByVal sql_trans As SqlTransaction,
                                          ByVal table_name As String,
                                          ByVal segment_uuid As String,
                                          Optional ByVal column_name_to_filter As String = "segment_uuid",
                                          Optional ByVal gmt_last_updated As String = "",
                                          Optional ByVal count_only As Boolean = False,
                                          Optional ByVal pending_only As Boolean = False) As DataSet

        Dim table_data_set As New DataSet
        Try

            Dim sel_str As String = "SELECT "

            ' With count_only the result table has one column, count, instead of every column of
            ' table_name.
            If count_only Then
                sel_str = sel_str & "COUNT(*) AS count "
            Else
                sel_str = sel_str & table_name & ".* "
            End If

            ' Only the filter value is a parameter; the table and column names are joined into the
            ' text. For example table_name "T" with count_only and pending_only gives "SELECT
            ' COUNT(*) AS count FROM T WHERE  segment_uuid = @segment_uuid AND (lc_ispending IN
            ' (1,2,3))".
            Dim tableDA As New SqlDataAdapter((sel_str & "FROM " & table_name & " WHERE  " & column_name_to_filter & " = @segment_uuid"), sql_conn)
            ' A Nothing segment_uuid is sent as an empty string, so the query then matches rows
            ' whose filter column is empty, not NULL ones.
            tableDA.SelectCommand.Parameters.AddWithValue("@segment_uuid", If(segment_uuid, ""))

            ' pending_only takes precedence: when it is set, any gmt_last_updated value is
            ' ignored.
            If pending_only Then
                tableDA.SelectCommand.CommandText &= " AND (lc_ispending IN (1,2,3))"
            Else
                ' The empty default skips the timestamp filter; passing Nothing instead of
                ' omitting the argument fails here on Length.
                If gmt_last_updated.Length <> 0 Then
                    tableDA.SelectCommand.CommandText &= " AND (gmt_last_updated > @gmt_last_updated)"
                    tableDA.SelectCommand.Parameters.AddWithValue("@gmt_last_updated", gmt_last_updated)
                End If
            End If

            ' SqlClient refuses to run a command on a connection with an open local transaction
            ' unless the command is enlisted in it, so this must be set before filling.
            tableDA.SelectCommand.Transaction = sql_trans

            ' FillSchema first gives the table its keys and column constraints from the database,
            ' so later merges of this table can match rows by key.
            tableDA.FillSchema(table_data_set, SchemaType.Mapped, table_name)
            tableDA.Fill(table_data_set, table_name)
        Catch ex As Exception
            Throw ex
        End Try

        Return table_data_set

    End Function

    ''' <summary>
    ''' Runs the getAssetTemplate lookup query through getListFromDBUsingLookupXML using only the
    ''' first nine entries of incoming_params.
    ''' </summary>
    Friend Function getAssetTemplateDataSet(ByVal connection_string As String,
                                    ByVal incoming_params(,) As String,
                                     ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                      ByRef row_count As String) As DataSet

        Dim data_set As New DataSet

        Try
            Dim local_incoming_params(2, 2) As String


            ' Array.Copy treats both 2-D arrays as flat row-major sequences, so the first three
            ' name/value/third-entry rows are kept and later rows are dropped; a 4x3 array keeps
            ' rows 0 to 2. An array with fewer than nine elements makes Copy throw, and the
            ' exception is rethrown with this method's name as Source.
            Array.Copy(incoming_params, local_incoming_params, 9)
            data_set = getListFromDBUsingLookupXML("getAssetTemplate", connection_string, local_incoming_params, level_2_qry_xml, row_count)

            Return data_set

        Catch ex As Exception
            ex.Source = "getAssetTemplateDataSet"
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same as getAssetTemplateDataSet but for the getSegmentTemplate lookup, with the same
    ''' nine-element copy of incoming_params.
    ''' </summary>
    Friend Function getSegmentTemplateDataSet(ByVal connection_string As String,
                                    ByVal incoming_params(,) As String,
                                     ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                      ByRef row_count As String) As DataSet

        Dim data_set As New DataSet

        Try
            Dim local_incoming_params(2, 2) As String


            Array.Copy(incoming_params, local_incoming_params, 9)
            data_set = getListFromDBUsingLookupXML("getSegmentTemplate", connection_string, local_incoming_params, level_2_qry_xml, row_count)

            Return data_set

        Catch ex As Exception
            ex.Source = "getSegmentTemplateDataSet"
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Finds an asset with query_as and then returns getAssetTemplate for that asset's site, id and
    ''' type code. Returns Nothing when the query definition is absent from level_2_qry_xml or
    ''' query_as reports nothing.
    ''' </summary>
    Friend Function getAssetTemplateByAsset(ByVal connection_string As String,
                                    ByVal incoming_params(,) As String,
                                     ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                      ByRef row_count As String) As DataSet

        Dim result As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim xml_query_info(,) As Object = Nothing

        Try

            sql_conn = initializeConnection(connection_string)

            If getQueryInfoFromXML("query_as", level_2_qry_xml, xml_query_info) Then
                ' Rows(0) is only read when query_as returns a positive number; any further rows
                ' in the result are ignored.
                If _clsDBAsset.query_as(sql_conn, incoming_params, xml_query_info, result) > 0 Then
                    ' Builds the three-row parameter list getAssetTemplate receives: each row
                    ' holds a key name, that key's value from the first result row, and a third
                    ' entry.
                    Dim new_param_list(2, 2) As String
                    new_param_list(0, 0) = "as_db_site"
                    new_param_list(0, 1) = result.Tables(0).Rows(0).Item("as_db_site")
                    new_param_list(0, 2) = CStr(200)

                    new_param_list(1, 0) = "as_db_id"
                    new_param_list(1, 1) = result.Tables(0).Rows(0).Item("as_db_id")
                    new_param_list(1, 2) = CStr(3)

                    new_param_list(2, 0) = "as_type_code"
                    new_param_list(2, 1) = result.Tables(0).Rows(0).Item("as_type_code")
                    new_param_list(2, 2) = CStr(3)
                    ' The lookup data and connection are released before the nested call, which
                    ' gets the connection string and not this connection; setting sql_conn to
                    ' Nothing stops the Finally block from closing it again.
                    result.Clear()
                    result = Nothing
                    sql_conn.Close()
                    sql_conn = Nothing
                    Return getAssetTemplate(connection_string, new_param_list, level_2_qry_xml, row_count)

                Else
                    ' Nothing here means no matching asset, as opposed to an exception, which is
                    ' rethrown with this method's name as Source.
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ex.Source = "getAssetTemplateByAsset"
            Throw ex
        Finally
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try


    End Function

    ''' <summary>
    ''' Segment counterpart of getAssetTemplateByAsset: finds a segment with query_sg and returns
    ''' getSegmentTemplate for its site, id and type code, or Nothing when the query definition is
    ''' missing or query_sg reports nothing.
    ''' </summary>
    Friend Function getSegmentTemplateBySegment(ByVal connection_string As String,
                                    ByVal incoming_params(,) As String,
                                     ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                      ByRef row_count As String) As DataSet

        Dim result As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim xml_query_info(,) As Object = Nothing

        Try

            sql_conn = initializeConnection(connection_string)

            If getQueryInfoFromXML("query_sg", level_2_qry_xml, xml_query_info) Then
                ' As in the asset version, only the first row is used and only after query_sg
                ' returns a positive number.
                If _clsDBSegment.query_sg(sql_conn, incoming_params, xml_query_info, result) > 0 Then
                    Dim new_param_list(2, 2) As String
                    new_param_list(0, 0) = "sg_db_site"
                    new_param_list(0, 1) = result.Tables(0).Rows(0).Item("sg_db_site")
                    new_param_list(0, 2) = CStr(200)

                    new_param_list(1, 0) = "sg_db_id"
                    new_param_list(1, 1) = result.Tables(0).Rows(0).Item("sg_db_id")
                    new_param_list(1, 2) = CStr(3)

                    new_param_list(2, 0) = "sg_type_code"
                    new_param_list(2, 1) = result.Tables(0).Rows(0).Item("sg_type_code")
                    new_param_list(2, 2) = CStr(3)
                    result.Clear()
                    result = Nothing
                    sql_conn.Close()
                    sql_conn = Nothing
                    Return getSegmentTemplate(connection_string, new_param_list, level_2_qry_xml, row_count)

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ex.Source = "getSegmentTemplateBySegment"
            Throw ex
        Finally
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try


    End Function

    ''' <summary>
    ''' Runs q_belmemex_as_type_list with incoming_params and returns getAssetTemplate for the
    ''' as_db_site, as_db_id and as_type_code of its first row, or Nothing when the definition is
    ''' missing or the query reports nothing.
    ''' </summary>
    Friend Function getAssetTemplateByAsType(ByVal connection_string As String,
                                   ByVal incoming_params(,) As String,
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                     ByRef row_count As String) As DataSet


        Dim result As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim xml_query_info(,) As Object = Nothing

        Try

            sql_conn = initializeConnection(connection_string)

            If getQueryInfoFromXML("q_belmemex_as_type_list", level_2_qry_xml, xml_query_info) Then
                If _clsDBAsset.q_belmemex_as_type_list(sql_conn, incoming_params, xml_query_info, result) > 0 Then
                    Dim new_param_list(2, 2) As String
                    new_param_list(0, 0) = "as_db_site"
                    new_param_list(0, 1) = result.Tables(0).Rows(0).Item("as_db_site")
                    new_param_list(0, 2) = CStr(200)

                    new_param_list(1, 0) = "as_db_id"
                    new_param_list(1, 1) = result.Tables(0).Rows(0).Item("as_db_id")
                    new_param_list(1, 2) = CStr(3)

                    new_param_list(2, 0) = "as_type_code"
                    new_param_list(2, 1) = result.Tables(0).Rows(0).Item("as_type_code")
                    new_param_list(2, 2) = CStr(3)
                    result.Clear()
                    result = Nothing
                    sql_conn.Close()
                    sql_conn = Nothing
                    Return getAssetTemplate(connection_string, new_param_list, level_2_qry_xml, row_count)

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ex.Source = "getAssetTemplateByAsType"
            Throw ex
        Finally
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try


    End Function
    ''' <summary>
    ''' Runs query_sg with incoming_params and returns getSegmentTemplate for the sg_db_site,
    ''' sg_db_id and sg_type_code of the first row, or Nothing when the definition is missing or
    ''' query_sg reports nothing.
    ''' </summary>
    Friend Function getSegmentTemplateBySgType(ByVal connection_string As String,
                                    ByVal incoming_params(,) As String,
                                     ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                      ByRef row_count As String) As DataSet


        Dim result As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim xml_query_info(,) As Object = Nothing

        Try

            sql_conn = initializeConnection(connection_string)

            If getQueryInfoFromXML("query_sg", level_2_qry_xml, xml_query_info) Then
                If _clsDBSegment.query_sg(sql_conn, incoming_params, xml_query_info, result) > 0 Then
                    Dim new_param_list(2, 2) As String
                    new_param_list(0, 0) = "sg_db_site"
                    new_param_list(0, 1) = result.Tables(0).Rows(0).Item("sg_db_site")
                    new_param_list(0, 2) = CStr(200)

                    new_param_list(1, 0) = "sg_db_id"
                    new_param_list(1, 1) = result.Tables(0).Rows(0).Item("sg_db_id")
                    new_param_list(1, 2) = CStr(3)

                    new_param_list(2, 0) = "sg_type_code"
                    new_param_list(2, 1) = result.Tables(0).Rows(0).Item("sg_type_code")
                    new_param_list(2, 2) = CStr(3)
                    result.Clear()
                    result = Nothing
                    sql_conn.Close()
                    sql_conn = Nothing
                    Return getSegmentTemplate(connection_string, new_param_list, level_2_qry_xml, row_count)

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ex.Source = "getSegmentTemplateBySgType"
            Throw ex
        Finally
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try


    End Function

    ''' <summary>
    ''' Looks up a model with query_md and returns getAssetTemplate for the asset key columns
    ''' (as_db_site, as_db_id, as_type_code) carried on the model's first row. Unlike the other
    ''' lookups, this connection stays open while getAssetTemplate runs and is only closed in
    ''' Finally.
    ''' </summary>
    Friend Function getAssetTemplateByModel(ByVal connection_string As String,
                                   ByVal incoming_params(,) As String,
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                     ByRef row_count As String) As DataSet


        Dim result As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim xml_query_info(,) As Object = Nothing

        Try

            sql_conn = initializeConnection(connection_string)

            If getQueryInfoFromXML("query_md", level_2_qry_xml, xml_query_info) Then
                If _clsDBModel.query_md(sql_conn, incoming_params, xml_query_info, result) > 0 Then
                    Dim new_param_list(2, 2) As String
                    new_param_list(0, 0) = "as_db_site"
                    new_param_list(0, 1) = result.Tables(0).Rows(0).Item("as_db_site")
                    new_param_list(0, 2) = CStr(200)

                    new_param_list(1, 0) = "as_db_id"
                    new_param_list(1, 1) = result.Tables(0).Rows(0).Item("as_db_id")
                    new_param_list(1, 2) = CStr(3)

                    new_param_list(2, 0) = "as_type_code"
                    new_param_list(2, 1) = result.Tables(0).Rows(0).Item("as_type_code")
                    new_param_list(2, 2) = CStr(3)

                    Return getAssetTemplate(connection_string, new_param_list, level_2_qry_xml, row_count)

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ex.Source = "getAssetTemplateByModel"
            Throw ex
        Finally
            ' Runs on every exit, including after the Return above has already evaluated
            ' getAssetTemplate's result.
            result = Nothing
            sql_conn.Close()
            sql_conn = Nothing
        End Try


    End Function
    ''' <summary>
    ''' Returns one DataSet merging three lookups run with the same incoming_params: getModel,
    ''' getAAGrpByAssetList and getModelNumData.
    ''' </summary>
    Friend Function getModel(ByVal connection_string As String,
                                       ByVal incoming_params(,) As String,
                                        ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                         ByRef row_count As String) As DataSet

        Dim data_set As New DataSet
        Try

            data_set = getListFromDBUsingLookupXML("getModel", connection_string, incoming_params, level_2_qry_xml, row_count)
            ' row_count is handed by reference to each lookup in turn, so if those calls set it,
            ' the caller sees what the last one left.
            data_set.Merge(getListFromDBUsingLookupXML("getAAGrpByAssetList", connection_string, incoming_params, level_2_qry_xml, row_count))

            data_set.Merge(getListFromDBUsingLookupXML("getModelNumData", connection_string, incoming_params, level_2_qry_xml, row_count))
            Return data_set
        Catch ex As Exception
            ex.Source = "getModel"
            Throw ex
        Finally
            ' In VB the Return value is taken before Finally runs, so clearing the local here does
            ' not affect what the caller receives.
            data_set = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs the asset and segment "like" queries together through q_belmemex_as_and_seg_using_like
    ''' and returns whatever that fills into result.
    ''' </summary>
    Friend Function getSiteAssetAndSegmentListUsingLike(ByVal connection_string As String,
                                   ByVal incoming_params(,) As String,
                                    ByVal level_2_qry_xml As System.Xml.XmlDocument, ByRef row_count As String) As DataSet

        Dim result As DataSet = New DataSet
        Dim sql_conn As New SqlConnection
        Dim xml_query_info_as(,) As Object = Nothing
        Dim xml_query_info_sg(,) As Object = Nothing
        Try

            sql_conn = initializeConnection(connection_string)

            ' And, unlike AndAlso, evaluates both calls, so both query definitions are read even
            ' when the first is missing; the query runs only when both are found.
            If getQueryInfoFromXML("q_belmemex_as_using_like", level_2_qry_xml, xml_query_info_as) And
                    getQueryInfoFromXML("q_belmemex_seg_using_like", level_2_qry_xml, xml_query_info_sg) Then

                _clsDBAsset.q_belmemex_as_and_seg_using_like(sql_conn, incoming_params, xml_query_info_as, xml_query_info_sg, result)

            End If
            ' When either definition is missing, the caller gets an empty DataSet, not Nothing.
            Return result
        Catch ex As Exception
            ex.Source = "getAssetAndSegmentListUsingLike"
            result = Nothing
            Throw ex
        Finally
            sql_conn.Close()
            sql_conn = Nothing
        End Try


    End Function
    ''' <summary>
    ''' Merges the agent rights group list and the agent rights list into one DataSet. Any exception
    ''' makes the method return Nothing instead of rethrowing.
    ''' </summary>
    Friend Function getGroupRightsSetUp(ByVal connection_string As String,
                                       ByVal incoming_params(,) As String,
                                        ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                         ByRef row_count As String) As DataSet

        Dim data_set As New DataSet

        Try

            data_set = getListFromDBUsingLookupXML("getAgentRightsGroupList", connection_string, incoming_params, level_2_qry_xml, row_count)
            data_set.Merge(getListFromDBUsingLookupXML("getAgentRightsList", connection_string, incoming_params, level_2_qry_xml, row_count))

        Catch ex As Exception
            data_set = Nothing
        End Try

        Return data_set

    End Function

    ''' <summary>
    ''' Builds the full template DataSet for an asset given by the as_db_site, as_db_id and
    ''' as_type_code entries: model data, numeric and character template tables renamed to model_*
    ''' names, test data, probe, manufacturer, value lists and groups. All queries share one
    ''' connection, and query_set is a scratch DataSet reused for each step.
    ''' </summary>
    Protected Function getModelTemplate(ByVal connection_string As String,
                               ByVal incoming_params(,) As String,
                                ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                 ByRef row_count As String) As DataSet

        Dim data_set As New DataSet
        Dim query_set As New DataSet

        ' changeParams derives from incoming_params the list used for the asset-keyed queries
        ' below.
        Dim param_list_by_segment(,) As String = changeParams(incoming_params,
                                        {"as_db_site",
                                            "as_db_id",
                            "as_type_code"})

        Dim ta_group_params(,) As String = changeParams(incoming_params,
                                        {"belmemex_g_aa_id"})

        Dim xml_query_info(,) As Object = Nothing
        Dim sql_conn As New SqlConnection

        ' Columns each model_* template table must have before merging; missing ones are added as
        ' strings so both tables end up with the same column set whatever their query returned.
        Dim add_col_name_list() As String = {"data_value",
                            "asset_org_site",
                            "asset_UUID",
                            "as_type_code",
                            "gmt_last_updated",
                            "last_upd_db_site",
                            "last_upd_db_id",
                            "lc_ispending"}

        Try

            sql_conn = initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_md_tmp", level_2_qry_xml, xml_query_info)

            _clsDBModel.q_belmemex_sg_md_tmp(sql_conn, param_list_by_segment, xml_query_info, query_set)
            ' The query fills a table named belmemex_sg_md_tmp. Renaming it to model gives the same
            ' table name as the by-model path.
            query_set.Tables("belmemex_sg_md_tmp").TableName = "model"

            ' A column added with only a name gets the DataColumn default type, String.
            If Not (query_set.Tables("model").Columns.Contains("lc_ispending")) Then
                query_set.Tables("model").Columns.Add("lc_ispending")
            End If
            ' Clear empties the rows but keeps the tables, so later merges of query_set add no
            ' rows twice while table structure stays in place.
            data_set.Merge(query_set)
            query_set.Clear()


            getQueryInfoFromXML("q_belmemex_as_num_tmp", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_as_num_tmp(sql_conn, param_list_by_segment, xml_query_info, query_set)
            query_set.Tables("asset_num_tmp").TableName = "model_num_tmp"

            ' Adding any missing names first also guarantees asset_org_site and asset_UUID exist,
            ' so the renames below cannot fail on a missing column.
            For Each this_col_name As String In add_col_name_list
                If Not (query_set.Tables("model_num_tmp").Columns.Contains(this_col_name)) Then
                    query_set.Tables("model_num_tmp").Columns.Add(this_col_name, GetType(System.String))
                End If
            Next

            ' Created with no type, so this column is a String column with no values in the
            ' existing rows.
            Dim model_db_id_col As New DataColumn("model_db_id")

            query_set.Tables("model_num_tmp").Columns.Item("asset_org_site").ColumnName = "model_db_site"
            query_set.Tables("model_num_tmp").Columns.Item("asset_UUID").ColumnName = "model_id"

            query_set.Tables("model_num_tmp").Columns.Add(model_db_id_col)
            ' Marks the renamed rows as Unchanged, so they reach data_set in that state after the
            ' merge.
            query_set.AcceptChanges()

            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_as_chr_tmp", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_as_chr_tmp(sql_conn, param_list_by_segment, xml_query_info, query_set)
            query_set.Tables("asset_chr_tmp").TableName = "model_chr_tmp"


            For Each this_col_name As String In add_col_name_list
                If Not (query_set.Tables("model_chr_tmp").Columns.Contains(this_col_name)) Then
                    query_set.Tables("model_chr_tmp").Columns.Add(this_col_name, GetType(System.String))
                End If
            Next

            Dim model_db_id_col_chr As New DataColumn("model_db_id")

            query_set.Tables("model_chr_tmp").Columns.Item("asset_org_site").ColumnName = "model_db_site"
            query_set.Tables("model_chr_tmp").Columns.Item("asset_UUID").ColumnName = "model_id"

            query_set.Tables("model_chr_tmp").Columns.Add(model_db_id_col_chr)
            query_set.AcceptChanges()

            data_set.Merge(query_set)
            query_set.Clear()

            ' Single-row parameter list with the name structure_only, value "1" and third entry
            ' "1", used for the test location and probe queries.
            Dim param_list_by_user(0, 2) As String

            param_list_by_user(0, 0) = "structure_only"
            param_list_by_user(0, 1) = "1"
            param_list_by_user(0, 2) = "1"

            getQueryInfoFromXML("q_belmemex_ts_user_global_num_data_tmp", level_2_qry_xml, xml_query_info)
            ' This query gets the asset-keyed list, not param_list_by_user.
            _clsDBTest.q_belmemex_ts_user_global_num_data_tmp(sql_conn, param_list_by_segment, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_ts_user_test_locations_by_user_g_ts_id", level_2_qry_xml, xml_query_info)
            _clsDBTest.q_belmemex_ts_user_test_locations_by_user_g_ts_id(sql_conn, param_list_by_user, xml_query_info, query_set)
            ' The query must fill a table with exactly this name, since the name lookup returns
            ' Nothing otherwise and setting TableName then throws; renaming lets the by-model path
            ' produce the same table name.
            query_set.Tables("q_belmemex_ts_user_test_location_by_user_g_ts_id").TableName = "q_belmemex_ts_user_test_locations"
            data_set.Merge(query_set)
            query_set.Clear()


            getQueryInfoFromXML("q_belmemex_ts_user_probe", level_2_qry_xml, xml_query_info)
            _clsDBTest.q_belmemex_ts_user_probe(sql_conn, param_list_by_user, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()


            getQueryInfoFromXML("q_belmemex_mf_list", level_2_qry_xml, xml_query_info)
            ' The manufacturer list and the value list below get an empty parameter array.
            _clsDBModel.q_belmemex_mf_list(sql_conn, New String(,) {}, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_np_value_list(sql_conn, New String(,) {}, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_groups(sql_conn, param_list_by_segment, xml_query_info, query_set)
            data_set.Merge(query_set)

        Catch ex As Exception
            ex.Source = "getModelTemplate"
            Throw ex

        Finally
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try

        Return data_set

    End Function
    ''' <summary>
    ''' Builds the same template DataSet as getModelTemplate but from model keys (model_db_site,
    ''' model_db_id, model_id): query_md finds the model, and its first row supplies both the asset
    ''' keys for the template queries and the id used for the test location and probe queries.
    ''' </summary>
    Protected Function getModelTemplateByModel(ByVal connection_string As String,
                               ByVal incoming_params(,) As String,
                                ByVal level_2_qry_xml As System.Xml.XmlDocument,
                                 ByRef row_count As String) As DataSet

        Dim data_set As New DataSet
        Dim query_set As New DataSet

        Dim param_list_by_model(,) As String = changeParams(incoming_params,
                                     {"model_db_site",
                                    "model_db_id",
                                    "model_id"})

        Dim ta_group_params(,) As String = changeParams(incoming_params,
                                        {"belmemex_g_aa_id"})

        Dim xml_query_info(,) As Object = Nothing
        Dim sql_conn As New SqlConnection

        Dim add_col_name_list() As String = {"data_value",
                            "asset_org_site",
                            "asset_UUID",
                            "as_type_code",
                            "gmt_last_updated",
                            "last_upd_db_site",
                            "last_upd_db_id",
                            "lc_ispending"}
        Dim model_ts_tmp_id As String = ""
        Dim asset_param_list(2, 2) As String
        Dim user_g_ts_params(0, 2) As String
        Try

            sql_conn = initializeConnection(connection_string)
            getQueryInfoFromXML("query_md", level_2_qry_xml, xml_query_info)
            ' The model table must come back with at least one row, since Rows(0) is read below;
            ' otherwise an exception is rethrown to the caller.
            _clsDBModel.query_md(sql_conn, param_list_by_model, xml_query_info, query_set)
            If Not (query_set.Tables("model").Columns.Contains("lc_ispending")) Then
                query_set.Tables("model").Columns.Add("lc_ispending")
            End If
            ' Kept for the user_g_ts_id parameter passed to the test location and probe queries
            ' further down.
            model_ts_tmp_id = query_set.Tables("model").Rows(0).Item("lc_ts_tmp_id")

            ' The asset keys are read from the model row before the Clear below empties that
            ' table.
            Dim asset_org_site_str As String = CType(query_set.Tables("model").Rows(0).Item("as_db_site"), String)
            Dim asset_db_id_str As String = CType(query_set.Tables("model").Rows(0).Item("as_db_id"), String)
            Dim asset_type_str As String = CType(query_set.Tables("model").Rows(0).Item("as_type_code"), String)
            ' Every row of this list uses "3" as its third entry, whereas the By… lookups above
            ' pass "200" for the site row.
            asset_param_list(0, 0) = "as_db_site"
            asset_param_list(0, 1) = asset_org_site_str
            asset_param_list(0, 2) = CStr(3)

            asset_param_list(1, 0) = "as_db_id"
            asset_param_list(1, 1) = asset_db_id_str
            asset_param_list(1, 2) = CStr(3)

            asset_param_list(2, 0) = "as_type_code"
            asset_param_list(2, 1) = asset_type_str
            asset_param_list(2, 2) = CStr(3)

            query_set.Clear()
            data_set.Merge(query_set)

            getQueryInfoFromXML("q_belmemex_as_num_tmp", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_as_num_tmp(sql_conn, asset_param_list, xml_query_info, query_set)
            query_set.Tables("asset_num_tmp").TableName = "model_num_tmp"

            For Each this_col_name As String In add_col_name_list
                If Not (query_set.Tables("model_num_tmp").Columns.Contains(this_col_name)) Then
                    query_set.Tables("model_num_tmp").Columns.Add(this_col_name, GetType(System.String))
                End If
            Next

            Dim model_db_id_col As New DataColumn("model_db_id")

            query_set.Tables("model_num_tmp").Columns.Item("asset_org_site").ColumnName = "model_db_site"
            query_set.Tables("model_num_tmp").Columns.Item("asset_UUID").ColumnName = "model_id"

            query_set.Tables("model_num_tmp").Columns.Add(model_db_id_col)
            query_set.AcceptChanges()

            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_as_chr_tmp", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_as_chr_tmp(sql_conn, asset_param_list, xml_query_info, query_set)
            query_set.Tables("asset_chr_tmp").TableName = "model_chr_tmp"

            For Each this_col_name As String In add_col_name_list
                If Not (query_set.Tables("model_chr_tmp").Columns.Contains(this_col_name)) Then
                    query_set.Tables("model_chr_tmp").Columns.Add(this_col_name, GetType(System.String))
                End If
            Next

            Dim model_chr_db_id_col As New DataColumn("model_db_id")

            query_set.Tables("model_chr_tmp").Columns.Item("asset_org_site").ColumnName = "model_db_site"
            query_set.Tables("model_chr_tmp").Columns.Item("asset_UUID").ColumnName = "model_id"

            query_set.Tables("model_chr_tmp").Columns.Add(model_chr_db_id_col)
            query_set.AcceptChanges()

            data_set.Merge(query_set)
            query_set.Clear()


            getQueryInfoFromXML("q_belmemex_ts_user_global_num_data_tmp", level_2_qry_xml, xml_query_info)
            _clsDBTest.q_belmemex_ts_user_global_num_data_tmp(sql_conn, asset_param_list, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()


            ' Single-row list passing the model's lc_ts_tmp_id as user_g_ts_id to the next two
            ' queries.
            user_g_ts_params(0, 0) = "user_g_ts_id"
            user_g_ts_params(0, 1) = model_ts_tmp_id
            user_g_ts_params(0, 2) = "3"

            getQueryInfoFromXML("q_belmemex_ts_user_test_locations_by_user_g_ts_id", level_2_qry_xml, xml_query_info)
            _clsDBTest.q_belmemex_ts_user_test_locations_by_user_g_ts_id(sql_conn, user_g_ts_params, xml_query_info, query_set)
            query_set.Tables("q_belmemex_ts_user_test_location_by_user_g_ts_id").TableName = "q_belmemex_ts_user_test_locations"
            data_set.Merge(query_set)
            query_set.Clear()


            getQueryInfoFromXML("q_belmemex_ts_user_probe", level_2_qry_xml, xml_query_info)
            _clsDBTest.q_belmemex_ts_user_probe(sql_conn, user_g_ts_params, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()


            getQueryInfoFromXML("q_belmemex_mf_list", level_2_qry_xml, xml_query_info)
            _clsDBModel.q_belmemex_mf_list(sql_conn, New String(,) {}, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_np_value_list(sql_conn, New String(,) {}, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()

            getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, xml_query_info)
            _clsDBAsset.q_belmemex_groups(sql_conn, asset_param_list, xml_query_info, query_set)
            data_set.Merge(query_set)
            query_set.Clear()

        Catch ex As Exception
            ex.Source = "getModelTemplate"
            Throw ex

        Finally
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try

        Return data_set

    End Function

    ''' <summary>
    ''' Adds empty copies of five user tables to the caller's DataSet, reads an insert definition
    ''' from XML and passes both to _clsDBGlobals.InsertModel on a new connection. Because
    ''' incoming_dataset is ByRef, the caller sees the added tables and the accepted row states; any
    ''' exception makes the method return Nothing.
    ''' </summary>
    Friend Function createModel(ByVal connection_string As String,
                                   ByRef incoming_dataset As DataSet) As Object

        Dim sql_conn As SqlConnection
        Dim xml_incoming_doc As New XmlDocument
        Dim xml_incoming_ds As DataSet = New DataSet
        Dim xml_incoming_string As String
        Dim xml_text_reader As XmlTextReader

        Dim join_column_list(,) As String = Nothing
        Dim suppressed_column_list(,) As String = Nothing

        Dim adapterTA As SqlDataAdapter
        Dim sqlTA As String

        Dim ts_user_globalDS_tmp As New DataSet
        Dim aa_user_globalDS_tmp As New DataSet
        Dim user_faultzone_recDS_tmp As New DataSet
        Dim user_faultzone_descDS_tmp As New DataSet
        Dim user_mloc_base_type_descDS_tmp As New DataSet


        Try

            sql_conn = initializeConnection(connection_string)

            ' The false condition returns no rows, so Fill only creates a table with the
            ' database's columns, and Merge adds that empty table to incoming_dataset.
            sqlTA = "SELECT * FROM aa_user_global where 1=2"
            adapterTA = New SqlDataAdapter(sqlTA, sql_conn)
            adapterTA.Fill(aa_user_globalDS_tmp, "aa_user_global")
            incoming_dataset.Merge(aa_user_globalDS_tmp)

            sqlTA = "SELECT * FROM ts_user_global where 1=2"
            adapterTA = New SqlDataAdapter(sqlTA, sql_conn)
            adapterTA.Fill(ts_user_globalDS_tmp, "ts_user_global")
            incoming_dataset.Merge(ts_user_globalDS_tmp)


            sqlTA = "SELECT * from user_faultzone_rec where 1 = 2"
            adapterTA = New SqlDataAdapter(sqlTA, sql_conn)
            adapterTA.Fill(user_faultzone_recDS_tmp, "user_faultzone_rec")
            incoming_dataset.Merge(user_faultzone_recDS_tmp)

            sqlTA = "SELECT * from user_faultzone_desc where 1 = 2"
            adapterTA = New SqlDataAdapter(sqlTA, sql_conn)
            adapterTA.Fill(user_faultzone_descDS_tmp, "user_faultzone_desc")
            incoming_dataset.Merge(user_faultzone_descDS_tmp)

            sqlTA = "SELECT * from user_mloc_base_type_desc where 1 = 2"
            adapterTA = New SqlDataAdapter(sqlTA, sql_conn)
            adapterTA.Fill(user_mloc_base_type_descDS_tmp, "user_mloc_base_type_desc")
            incoming_dataset.Merge(user_mloc_base_type_descDS_tmp)

            ' Marks every row in incoming_dataset Unchanged, including rows the caller supplied,
            ' not just the empty tables merged above.
            incoming_dataset.AcceptChanges()

            ' Takes the first element of the definition file named after the DataSet; if none
            ' matches, Item(0) is Nothing, OuterXml throws, and the method returns Nothing.
            xml_incoming_doc.Load(InsertDefLocation())
            xml_incoming_string = xml_incoming_doc.GetElementsByTagName(incoming_dataset.DataSetName).Item(0).OuterXml

            xml_text_reader = New XmlTextReader(xml_incoming_string, XmlNodeType.Document, Nothing)
            xml_incoming_ds.ReadXml(xml_text_reader)

            ' filterColumns fills join_column_list and suppressed_column_list from the incoming
            ' data and the XML definition; both start as Nothing and must be set before
            ' InsertModel uses them.
            filterColumns(incoming_dataset, xml_incoming_ds, join_column_list, suppressed_column_list)

            ' Whatever InsertModel returns is passed straight back to the caller as this method's
            ' result.
            Return _clsDBGlobals.InsertModel(sql_conn, incoming_dataset, xml_incoming_ds, join_column_list, suppressed_column_list, True, False)
        Catch

            ' Every failure, whether from schema loading, XML reading or the insert, ends here as
            ' Nothing, with no exception reaching the caller.
            Return Nothing
        Finally
            ' sql_conn is still Nothing if initializeConnection threw, which this check allows
            ' for.
            If sql_conn IsNot Nothing Then sql_conn.Close()
        End Try

    End Function


End Class
End Namespace

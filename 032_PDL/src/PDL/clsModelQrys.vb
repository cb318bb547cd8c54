' Builds and runs read-only SQL Server queries over model, manufacturer and asset-model data, and
' either loads the rows into a caller-supplied DataSet or returns a row count. Most public methods
' share one pattern: walk a two-column name/value parameter array, turn each non-empty pair into
' an equality test, handle the COUNT_ONLY key as a mode switch, then run the statement. Each name
' is quoted by ColumnName and each value is turned into a quoted literal by TextLiteral. Counts go
' through the shared clsDBGlobals helper. Fills go through a SqlDataAdapter into a fixed table
' name, and the method returns that table's row count.
Option Explicit On

Imports System.Data.DataSet
Imports System.Data.SqlClient
Imports PDL.clsDBGlobals
Imports PDL.ClsUtil

Namespace PDL
Public Class clsModelQrys

    ''' <summary>
    ''' One clsDBGlobals instance per object, used by every method for building the select list and
    ''' for count queries.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Returns text attribute values for models as a UNION of two halves: plain stored values and
    ''' values picked from a reference list. Both halves label their value display_value and add the
    ''' caller's return_columns. In count mode the whole UNION is counted instead of filled.
    ''' </summary>
    Public Function query_md_chr_data(sql_connection As SqlClient.SqlConnection,
                                   sql_parameters As Object(,),
                                   return_columns As Object(,),
                                   Optional return_dataset As DataSet = Nothing) _
                                   As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String
        Dim where_clause As String = ""
        Dim select_portion As String
        Dim j As Integer
        Dim count_only As Boolean

        ' Column 0 of each row is the filter name and column 1 its value. Rows whose value is
        ' empty add no filter. Names are upper-cased and right-trimmed only for matching;
        ' ColumnName quotes the original spelling.
        For j = 0 To sql_parameters.GetUpperBound(0)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        ' COUNT_ONLY only switches the mode and never becomes a filter. A value of
                        ' 1 turns it on, and any other value leaves the method in fill mode.
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    ' These asset type keys are qualified with model. Every other
                    ' key is taken as a model_chr_data column.
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        where_clause = where_clause & "model." &
                                            ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                    Case Else
                        where_clause = where_clause & "model_chr_data." &
                                ColumnName(sql_parameters(j, 0)) & " = " & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select

            End If
        Next

        ' The loop leaves a trailing " and " after the last test. Every condition appended later
        ' brings its own leading "and".
        where_clause = removeLastAndORInString(where_clause)
        ' The same select_portion is used in both halves, so both halves always have the same
        ' column count, which UNION requires.
        select_portion = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        ' The joins in this first half are nested. Each ON clause near the end binds to the
        ' nearest JOIN still without one, so the groups, group-type and attribute-type block is
        ' matched to model_chr_data first. Model is joined last, on its model keys and on its
        ' asset type against ref_BelmeMex_grp_as_nc_type. Moving an ON line changes which tables it
        ' pairs.
        sql = "(SELECT model_chr_data.data_value AS display_value, " & select_portion & " " &
        "FROM  model  " &
"INNER JOIN as_chr_dat_type      " &
"INNER JOIN model_chr_data ON as_chr_dat_type.ac_db_site = model_chr_data.ac_db_site AND as_chr_dat_type.ac_db_id = model_chr_data.ac_db_id AND as_chr_dat_type.ac_type_code = model_chr_data.ac_type_code      " &
"INNER JOIN eng_unit_type ON model_chr_data.eu_db_site = eng_unit_type.eu_db_site AND model_chr_data.eu_db_id = eng_unit_type.eu_db_id AND model_chr_data.eu_type_code = eng_unit_type.eu_type_code      " &
"INNER JOIN ref_BelmeMex_groups          " &
"INNER JOIN ref_BelmeMex_grp_as_nc_type              " &
"INNER JOIN ref_BelmeMex_as_nc_type ON ref_BelmeMex_grp_as_nc_type.belmemex_as_nc_type_id = ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id ON ref_BelmeMex_groups.group_id = ref_BelmeMex_grp_as_nc_type.group_id          " &
"ON model_chr_data.ac_db_site = ref_BelmeMex_as_nc_type.anc_db_site AND model_chr_data.ac_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND model_chr_data.ac_type_code = ref_BelmeMex_as_nc_type.anc_type_code      " &
"ON model.model_db_site = model_chr_data.model_db_site AND model.model_db_id = model_chr_data.model_db_id AND          model.model_id = model_chr_data.model_id AND model.as_db_site = ref_BelmeMex_grp_as_nc_type.as_db_site AND          model.as_db_id = ref_BelmeMex_grp_as_nc_type.as_db_id AND model.as_type_code = ref_BelmeMex_grp_as_nc_type.as_type_code " &
" LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site AND eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code  LEFT OUTER JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code "
        ' The rstat_type_code test, the 'C' test and the list_style tests are added only when at
        ' least one filter was given. Without filters, neither half has a WHERE.
        If where_clause <> "" Then
            ' The rstat test is appended to where_clause itself rather than to this half's SQL, so
            ' the second half gets it as well when it reuses where_clause.
            where_clause = where_clause & " and model_chr_data.rstat_type_code = 1"
            ' Count mode counts the rows of the whole UNION further down. The first half keeps
            ' only 'C' attributes with a null list_style.
            sql = sql & " where " & where_clause & " And ref_belmemex_as_nc_type.num_or_chr = 'C' " &
                    " and ref_BelmeMex_as_nc_type.list_style is null)"
        Else
            ' With no filters, the first half just closes its parenthesis, and no ORDER BY is
            ' added further down.
            sql = sql & ")"
        End If
        ' This half returns list-picked values: model_chr_data.data_value is looked up as an
        ' np_value_id in the list named by the group's belmemex_np_ref_id. The result is labelled
        ' display_value like the first half so that UNION lines the columns up. UNION also drops
        ' rows that are identical across both halves.
        sql = sql &
 " UNION (SELECT ref_BelmeMex_NP_values.np_value AS display_value, " &
select_portion & " FROM ref_unit_type  RIGHT OUTER JOIN ref_BelmeMex_as_nc_type " &
"     INNER JOIN ref_BelmeMex_grp_as_nc_type ON ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = ref_BelmeMex_grp_as_nc_type.belmemex_as_nc_type_id " &
"     INNER JOIN ref_BelmeMex_groups AS ref_BelmeMex_groups ON ref_BelmeMex_grp_as_nc_type.group_id = ref_BelmeMex_groups.group_id " &
"     INNER JOIN model ON ref_BelmeMex_grp_as_nc_type.as_db_site = model.as_db_site AND ref_BelmeMex_grp_as_nc_type.as_db_id = model.as_db_id AND ref_BelmeMex_grp_as_nc_type.as_type_code = model.as_type_code " &
"     LEFT OUTER JOIN " &
" model_chr_data " &
"         INNER JOIN as_chr_dat_type ON model_chr_data.ac_db_site = as_chr_dat_type.ac_db_site AND model_chr_data.ac_db_id = as_chr_dat_type.ac_db_id AND model_chr_data.ac_type_code = as_chr_dat_type.ac_type_code " &
"         INNER JOIN eng_unit_type ON model_chr_data.eu_db_site = eng_unit_type.eu_db_site AND model_chr_data.eu_db_id = eng_unit_type.eu_db_id AND model_chr_data.eu_type_code = eng_unit_type.eu_type_code " &
"     ON model.model_db_site = model_chr_data.model_db_site AND model.model_db_id = model_chr_data.model_db_id AND " &
"         model.model_id = model_chr_data.model_id AND ref_BelmeMex_as_nc_type.anc_db_site = model_chr_data.ac_db_site AND " &
"         ref_BelmeMex_as_nc_type.anc_db_id = model_chr_data.ac_db_id AND ref_BelmeMex_as_nc_type.anc_type_code = model_chr_data.ac_type_code " &
"     LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site AND eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code " &
" ON ref_unit_type.ru_type_code = eng_unit_type.ru_type_code " &
" LEFT OUTER JOIN ref_BelmeMex_NP_values ON model_chr_data.data_value = ref_BelmeMex_NP_values.np_value_id AND " &
" ref_BelmeMex_grp_as_nc_type.belmemex_np_ref_id = ref_BelmeMex_NP_values.np_list_id "
        If where_clause <> "" Then
            ' This half keeps list_style = 2, where the first half kept list_style null, so a
            ' given attribute type comes from only one half. The ORDER BY is appended only when
            ' filters exist and count mode is off, and it sorts the combined UNION result. With UNION, SQL Server
            ' accepts only ORDER BY items that appear in the select list, so return_columns must
            ' supply group_id and ordering_seq.
            sql = sql & " where " & where_clause & " And ref_belmemex_as_nc_type.num_or_chr = 'C' " &
            " AND ref_BelmeMex_as_nc_type.list_style = 2)"
            ' In count mode the UNION becomes a derived table, and SQL Server rejects ORDER BY
            ' inside a derived table without TOP. That is why the sort is skipped when counting.
            If Not count_only Then
                sql = sql & " ORDER BY " &
         "ref_belmemex_grp_as_nc_type.group_id, ref_belmemex_grp_as_nc_type.ordering_seq"
            End If
        Else
            sql = sql & ")"
        End If
        If count_only Then
            ' Wraps the whole UNION as a derived table so count(*) sees the combined rows. UNION
            ' has already removed duplicates, so a row present in both halves counts once.
            Return _clsDBGlobs.GetCountOnly(sql_connection, "SELECT count(*) FROM (" & sql & ") AS model_chr_count", False, 0)
        Else
            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            ' return_dataset must be supplied in fill mode, because Fill and the Tables lookup
            ' below both use it.
            sql_dataadapter.Fill(return_dataset, "model_chr_data")

            ' The count is taken from the named table after the fill. If the same dataset was
            ' filled into "model_chr_data" before, the earlier rows are counted too.
            Return return_dataset.Tables("model_chr_data").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Reads model rows filtered only on model columns, or counts them when COUNT_ONLY is 1.
    ''' </summary>
    Public Function query_md(sql_connection As SqlClient.SqlConnection,
                             sql_parameters As Object(,),
                             return_columns As Object(,),
                             Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String
        Dim where_clause As String = ""
        Dim select_portion As String
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer

        ' UBound on a two-dimensional array gives the upper bound of the first dimension, so j
        ' walks the parameter rows.
        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else
                        ' Every filter is qualified with "model.". Example: a row ("model_id ",
                        ' "M1") becomes model.[model_id] ='M1' and followed by a space.
                        where_clause = where_clause & "model." &
                            ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select
            End If
        Next

        ' Count mode does not build the select list, so return_columns is not read.
        If count_only Then
            sql = "SELECT count(*) FROM model "
        Else
            select_portion = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            sql = "SELECT " & select_portion & " FROM model "
        End If

        If where_clause <> "" Then
            ' The trailing "and " left by the loop joins straight onto the rstat test. Example:
            ' model.[model_id] ='M1' and  model.rstat_type_code = 1. Without filters there is no
            ' WHERE, so the rstat test is not applied.
            sql = sql & " where " & where_clause & " model.rstat_type_code = 1"
        End If

        If count_only Then
            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0)
            Return ret_cnt
        Else
            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            ' return_dataset must be supplied here, and the result lands in a table named "model".
            sql_dataadapter.Fill(return_dataset, "model")

            Return return_dataset.Tables("model").Rows.Count
        End If 'If count_only

    End Function



    ''' <summary>
    ''' Lists manufacturer rows filtered on manufacturer columns, sorted by company_name when
    ''' filling, or counts them.
    ''' </summary>
    Public Function q_belmemex_mf_list(ByVal sql_connection As SqlClient.SqlConnection,
                                    ByVal sql_parameters(,) As Object,
                                    ByVal return_columns(,) As Object,
                                    Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter

        Dim sql As String = ""
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        ' row_start is never assigned in this method, so it stays 0 when passed to GetCountOnly.
        Dim row_start As Integer ' Where does the user want to start the data collection ie elements 0 through 100.


        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else
                        where_clause = where_clause & "manufacturer." &
                            ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "

                End Select
            End If
        Next

        If count_only Then
            ' The count statement counts the manufacturer rows that match the same filters as the
            ' fill.
            sql = "Select count(*) from manufacturer "
        Else
            sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM manufacturer "
        End If

        If where_clause <> "" Then

            ' The rstat test is added only alongside caller filters, and it reuses the loop's
            ' trailing "and ".
            sql = sql & " where " & where_clause & " manufacturer.rstat_type_code = 1"

        End If 'If where_clause <> ""

        If count_only Then

            ' This call passes True and row_start, while query_md passes False and 0. The shown
            ' code does not reveal what the flag does inside GetCountOnly.
            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)


            Return ret_cnt

        Else

            ' The ORDER BY is added only in the fill path, after the WHERE, so the count statement
            ' never carries it.
            sql = sql & " order by company_name"

            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "manufacturer")

            Return return_dataset.Tables("manufacturer").Rows.Count

        End If 'If count_only

    End Function

    ''' <summary>
    ''' Reads numeric attribute rows for models, with their attribute type and unit details, or
    ''' counts them.
    ''' </summary>
    Public Function query_md_num_data(sql_connection As SqlClient.SqlConnection,
                                   sql_parameters As Object(,),
                                   return_columns As Object(,),
                                   Optional return_dataset As DataSet = Nothing) _
                                   As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String
        Dim where_clause As String = ""
        Dim select_portion As String
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer

        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else
                        ' All filters apply to model_num_data columns, with no special case for
                        ' asset type keys.
                        where_clause = where_clause & "model_num_data." &
                            ColumnName(sql_parameters(j, 0)) & " = " & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select

            End If
        Next

        If count_only Then
            ' The count statement has no joins and counts model_num_data rows alone. The fill
            ' statement's joins are all LEFT OUTER, so they add detail columns but do not drop
            ' data rows.
            sql = "Select count(*) from model_num_data "
        Else
            select_portion = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            ' Each lookup is a left join, so a data row with no matching attribute type or unit
            ' still comes back, with null detail columns.
            sql = "SELECT " & select_portion &
           " FROM model_num_data" &
           " LEFT OUTER JOIN as_num_dat_type" &
           " ON model_num_data.an_db_id = as_num_dat_type.an_db_id" &
           " AND model_num_data.an_db_site = as_num_dat_type.an_db_site" &
           " AND " &
           "     model_num_data.an_type_code =as_num_dat_type.an_type_code " &
           " LEFT OUTER JOIN eng_unit_type ON model_num_data.eu_db_id =" &
           "eng_unit_type.eu_db_id AND model_num_data.eu_db_site = " &
           "eng_unit_type.eu_db_site AND " &
           "     model_num_data.eu_type_code = eng_unit_type.eu_type_code" &
           " LEFT OUTER JOIN eng_unit_enum ON eng_unit_type.eu_db_id = " &
           "eng_unit_enum.eu_db_id" &
           " AND eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site" &
           " AND eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code" &
           " LEFT OUTER JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code"
        End If

        If where_clause <> "" Then
            ' The WHERE refers only to model_num_data, so the same clause is valid for both the
            ' count statement and the joined fill statement.
            sql = sql & " where " & where_clause & " model_num_data.rstat_type_code = 1"
        End If

        If count_only Then
            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0)
            Return ret_cnt
        Else
            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "model_num_data")

            Return return_dataset.Tables("model_num_data").Rows.Count
        End If 'If count_only

    End Function

    ''' <summary>
    ''' Lists models with their asset type and optional segment, sorted by user_tag_ident, or counts
    ''' them.
    ''' </summary>
    Public Function q_belmemex_model_list(sql_connection As SqlClient.SqlConnection,
                                  sql_parameters As Object(,),
                                  return_columns As Object(,),
                                  Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter

        Dim sql As String = ""
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        Dim row_start As Integer ' Where does the user want to start the data collection ie elements 0 through 100.

        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else
                        where_clause = where_clause & "model." &
                            ColumnName(sql_parameters(j, 0)) & " = " & TextLiteral(sql_parameters(j, 1)) & " and "

                End Select

            End If

        Next

        ' The inner join drops models whose as_type_code has no row in the asset-type reference
        ' table. The left join keeps models with no segment. The count statement uses these same
        ' joins.
        sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM model " &
"INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_asset_type.as_type_code=model.as_type_code " &
"LEFT JOIN segment_on_site ON segment_on_site.segment_UUID=model.segment_UUID "

        If where_clause <> "" Then

            ' The rstat test on model is added only when the caller gave filters.
            sql = sql & " where " & where_clause & " model.rstat_type_code = 1"

        End If 'If where_clause <> ""

        If count_only Then

            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)


            Return ret_cnt

        Else

            ' The sort is applied only when filling.
            sql = sql & " order by model.user_tag_ident asc"

            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "q_belmemex_model_list")

            Return return_dataset.Tables("q_belmemex_model_list").Rows.Count

        End If 'If count_only

    End Function

    ''' <summary>
    ''' Returns a table with model's column layout but no rows, for callers that need an empty table
    ''' shaped like model.
    ''' </summary>
    Public Function q_belmemex_sg_md_tmp(sql_connection As SqlClient.SqlConnection,
                                  sql_parameters As Object(,),
                                  return_columns As Object(,),
                                  Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String

        ' The condition 1 = 2 is never true, so no rows return, but Fill still creates the table's
        ' columns from the result metadata. The return value is therefore 0 unless earlier rows
        ' already sit in that table.
        sql = "Select * from model where 1 = 2"

        sql_comm.CommandText = sql
        sql_comm.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_comm
        sql_dataadapter.Fill(return_dataset, "belmemex_sg_md_tmp")


        Return return_dataset.Tables("belmemex_sg_md_tmp").Rows.Count

    End Function


    ''' <summary>
    ''' Same empty-layout query for asset_on_model. Callers must look the result up under the table
    ''' name "q_belmemex_site_tmp".
    ''' </summary>
    Public Function q_belmemex_as_on_md_tmp(sql_connection As SqlClient.SqlConnection,
                                  sql_parameters As Object(,),
                                  return_columns As Object(,),
                                  Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String

        sql = "Select * from asset_on_model where 1 = 2"

        sql_comm.CommandText = sql
        sql_comm.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_comm
        sql_dataadapter.Fill(return_dataset, "q_belmemex_site_tmp")


        Return return_dataset.Tables("q_belmemex_site_tmp").Rows.Count

    End Function

    ''' <summary>
    ''' Lists asset-model rows joined to their assets, filtered by caller parameters and optionally
    ''' by a list of asset UUIDs, or counts them.
    ''' </summary>
    Public Function q_belmemex_as_mod_list_by_asset_list(sql_connection As SqlClient.SqlConnection,
                                  sql_parameters As Object(,),
                                  return_columns As Object(,),
                                  Optional asset_list_dataset As DataSet = Nothing,
                                  Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter

        Dim sql As String = ""
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        Dim row_start As Integer


        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else


                        ' Parameter filters go on asset_model columns and end with "and ", so the
                        ' UUID group below joins onto them.
                        where_clause = where_clause & "asset_model." &
                            ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select
            End If 'If sql_parameters(j, 1) <> ""
        Next

        ' Only the first table of asset_list_dataset is read, and each of its rows must have an
        ' asset_UUID column. An empty table adds nothing.
        If Not asset_list_dataset Is Nothing Then
            For j = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
                ' Builds one parenthesised OR group. Example with UUIDs A and B: "(
                ' (asset_model.asset_UUID ='A')  or  (asset_model.asset_UUID ='B') ) ". With one
                ' row there is no "or".
                If j = 0 Then where_clause = where_clause & "("
                where_clause = where_clause & " (asset_model.asset_UUID =" & TextLiteral(asset_list_dataset.Tables(0).Rows(j)("asset_UUID").ToString()) & ") "
                If j < asset_list_dataset.Tables(0).Rows.Count - 1 Then
                    where_clause = where_clause & " or "
                Else
                    where_clause = where_clause & ") "
                End If
            Next
        End If

        ' The inner join drops asset_model rows that have no matching asset.
        sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset_model inner join asset on asset.UUID=asset_model.asset_UUID"

        If where_clause <> "" Then

            ' The rstat test here uses its own leading "and", so removeLastAndORInString is
            ' applied to where_clause first.
            sql = sql & " where " & removeLastAndORInString(where_clause) &
            " and asset_model.rstat_type_code = 1"

        End If 'If where_clause <> ""

        If count_only Then

            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)


            Return ret_cnt

        Else

            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            ' The table name is shared with q_belmemex_as_mod_list, so both methods write into the
            ' same table of a shared dataset.
            sql_dataadapter.Fill(return_dataset, "q_belmemex_as_mod_list")

            Return return_dataset.Tables("q_belmemex_as_mod_list").Rows.Count

        End If 'If count_only

    End Function

    ''' <summary>
    ''' Same query as q_belmemex_as_mod_list_by_asset_list but without the asset list. It fills the
    ''' same table name, so both methods add to one table when given the same dataset.
    ''' </summary>
    Public Function q_belmemex_as_mod_list(sql_connection As SqlClient.SqlConnection,
                                  sql_parameters As Object(,),
                                  return_columns As Object(,),
                                  Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter

        Dim sql As String = ""
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        Dim row_start As Integer


        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else


                        where_clause = where_clause & "asset_model." &
                            ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select
            End If 'If sql_parameters(j, 1) <> ""
        Next

        ' Same FROM and join as the list-driven variant, so the two fill identical column layouts.
        sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset_model inner join asset on asset.UUID=asset_model.asset_UUID"

        If where_clause <> "" Then

            ' The rstat test is on asset_model and is added only when the caller gave filters.
            sql = sql & " where " & removeLastAndORInString(where_clause) &
            " and asset_model.rstat_type_code = 1"

        End If 'If where_clause <> ""

        If count_only Then

            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)


            Return ret_cnt

        Else


            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "q_belmemex_as_mod_list")

            Return return_dataset.Tables("q_belmemex_as_mod_list").Rows.Count

        End If 'If count_only

    End Function

    ''' <summary>
    ''' Finds models through their asset links, with optional asset fields, an optional asset UUID
    ''' list and the model's segment. In count mode the statement selects count(*) directly.
    ''' </summary>
    Public Function query_md_by_asset(ByVal sql_connection As SqlClient.SqlConnection,
                                  ByVal sql_parameters(,) As Object,
                                  ByVal return_columns(,) As Object,
                                  Optional ByVal asset_list_dataset As DataSet = Nothing,
                                  Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter

        Dim where_clause As String = ""
        Dim columns As String
        Dim sql As String
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        Dim row_start As Integer ' Where does the user want to start the data collection ie elements 0 through 100.


        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case Else
                        ' Filters go on asset columns here, not on model or asset_model.
                        where_clause = where_clause & "asset." &
                            ColumnName(sql_parameters(j, 0)) & " = " & TextLiteral(sql_parameters(j, 1)) & " and "

                End Select

            End If 'If sql_parameters(j, 1) <> ""

        Next

        ' Same UUID OR group as in q_belmemex_as_mod_list_by_asset_list, but it tests asset.UUID
        ' and reads the asset_UUID column of the first table.
        If Not asset_list_dataset Is Nothing Then
            For j = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
                If j = 0 Then where_clause = where_clause & "("
                where_clause = where_clause & " (asset.UUID =" & TextLiteral(asset_list_dataset.Tables(0).Rows(j)("asset_UUID").ToString()) & ") "
                If j < asset_list_dataset.Tables(0).Rows.Count - 1 Then
                    where_clause = where_clause & " or "
                Else
                    where_clause = where_clause & ") "
                End If
            Next
        End If

        ' In count mode the statement itself selects count(*), so the SQL passed to GetCountOnly
        ' already holds an aggregate.
        If count_only Then
            columns = " count(*) "
        Else
            columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' asset_model links to model on three model key columns. Models without a segment_on_site
        ' row are kept by the left join.
        sql = "SELECT " & columns & " FROM asset_model  INNER JOIN " &
" asset ON asset_model.asset_UUID = asset.UUID " &
" INNER JOIN " &
" model ON asset_model.model_db_site = model.model_db_site AND asset_model.model_db_id = model.model_db_id AND " &
"asset_model.model_id = model.model_id " &
" left join segment_on_site on model.segment_UUID= segment_on_site.segment_UUID "

        If where_clause <> "" Then

            ' The status test uses model.rstat_type_code, not asset_model's or asset's.
            sql = sql & " where " & removeLastAndORInString(where_clause) & " and (model.rstat_type_code) = 1"

        End If 'If where_clause <> ""

        If count_only Then

            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)


            Return ret_cnt

        Else

            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "query_md_by_asset")

            Return return_dataset.Tables("query_md_by_asset").Rows.Count

        End If 'If count_only

    End Function

    ''' <summary>
    ''' Returns numeric ('N') attributes that have a summary ordering sequence, joined to their
    ''' group, unit and model, ordered by that sequence, or counts them.
    ''' </summary>
    Public Function q_belmemex_mod_sum_num(sql_connection As SqlClient.SqlConnection,
                                    sql_parameters As Object(,),
                                    return_columns As Object(,),
                                    Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        Dim row_start As Integer

        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    ' The three asset type keys are tested on model. Every other key is tested on
                    ' model_num_data.
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        where_clause = where_clause & "model." &
                             ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                    Case Else
                        where_clause = where_clause & "model_num_data." &
                             ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select
            End If
        Next

        ' In both modes the rest of the statement, including the FROM, is appended below.
        If count_only Then
            sql = "Select count(*) "
        Else
            sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' Nested joins: the chain from model_num_data through model is built first. The ON at
        ' the end then matches that chain to ref_belmemex_grp_as_nc_type by asset type and by
        ' attribute type id, and groups is joined after that.
        sql = sql &
"  from ref_belmemex_grp_as_nc_type " &
" INNER JOIN model_num_data " &
"     LEFT JOIN as_num_dat_type ON model_num_data.an_type_code = as_num_dat_type.an_type_code AND model_num_data.an_db_id = as_num_dat_type.an_db_id AND model_num_data.an_db_site = as_num_dat_type.an_db_site " &
"    LEFT JOIN eng_unit_type ON model_num_data.eu_type_code = eng_unit_type.eu_type_code AND model_num_data.eu_db_id =eng_unit_type.eu_db_id AND model_num_data.eu_db_site = eng_unit_type.eu_db_site " &
"      LEFT JOIN eng_unit_enum ON eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code AND eng_unit_type.eu_db_id =eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site " &
"      LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code " &
"     INNER JOIN ref_belmemex_as_nc_type ON model_num_data.an_type_code = ref_belmemex_as_nc_type.anc_type_code AND model_num_data.an_db_id =ref_belmemex_as_nc_type.anc_db_id AND " &
"          model_num_data.an_db_site = ref_belmemex_as_nc_type.anc_db_site " &
"     INNER JOIN model ON model_num_data.model_db_site = model.model_db_site AND model_num_data.model_id =model.model_id " &
" ON ref_belmemex_grp_as_nc_type.as_db_site = model.as_db_site AND ref_belmemex_grp_as_nc_type.as_db_id =model.as_db_id AND ref_belmemex_grp_as_nc_type.as_type_code = model.as_type_code AND " &
"      ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id "

        ' The 'N' test and the np_sum_ordering_seq test are added only when filters exist. Without
        ' filters, rows of every attribute kind and with null sequences are returned.
        If where_clause <> "" Then
            sql = sql & " where " & removeLastAndORInString(where_clause) & " and model_num_data.rstat_type_code = 1 " &
                        " And ref_belmemex_as_nc_type.num_or_chr = 'N' AND ref_belmemex_grp_as_nc_type.np_sum_ordering_seq Is Not Null "
        End If

        If count_only Then
            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)
            Return ret_cnt
        Else
            ' There is no space before ORDER BY here. It relies on the trailing space that ends
            ' both the join text and the WHERE text.
            sql = sql & "ORDER BY ref_belmemex_grp_as_nc_type.np_sum_ordering_seq"

            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "q_belmemex_mod_sum_num")

            Return return_dataset.Tables("q_belmemex_mod_sum_num").Rows.Count
        End If 'If count_only

    End Function

    ''' <summary>
    ''' Text ('C') attributes that have an np_sum_ordering_seq, built with the same nested join
    ''' layout as q_belmemex_mod_sum_num. Filled rows are ordered by that sequence.
    ''' </summary>
    Public Function q_belmemex_mod_sum_chr(sql_connection As SqlClient.SqlConnection,
                                    sql_parameters As Object(,),
                                    return_columns As Object(,),
                                    Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim sql As String
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim ret_cnt As Integer
        Dim row_start As Integer

        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    ' As in q_belmemex_mod_sum_num, asset type keys go on model and every other
                    ' key on model_chr_data.
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        where_clause = where_clause & "model." &
                             ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                    Case Else
                        where_clause = where_clause & "model_chr_data." &
                             ColumnName(sql_parameters(j, 0)) & " =" & TextLiteral(sql_parameters(j, 1)) & " and "
                End Select
            End If
        Next

        If count_only Then
            sql = "Select count(*) "
        Else
            sql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql = sql &
 " from ref_belmemex_grp_as_nc_type INNER JOIN model_chr_data " &
"     LEFT JOIN as_chr_dat_type ON model_chr_data.ac_type_code = as_chr_dat_type.ac_type_code AND model_chr_data.ac_db_id = as_chr_dat_type.ac_db_id AND model_chr_data.ac_db_site= as_chr_dat_type.ac_db_site    " &
"    LEFT JOIN eng_unit_type ON model_chr_data.eu_type_code = eng_unit_type.eu_type_code AND model_chr_data.eu_db_id = eng_unit_type.eu_db_id AND model_chr_data.eu_db_site = eng_unit_type.eu_db_site  " &
"     LEFT JOIN eng_unit_enum ON eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code AND eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site  " &
"     LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code  " &
"     INNER JOIN ref_belmemex_as_nc_type ON model_chr_data.ac_type_code = ref_belmemex_as_nc_type.anc_type_code AND model_chr_data.ac_db_id = ref_belmemex_as_nc_type.anc_db_id AND model_chr_data.ac_db_site = ref_belmemex_as_nc_type.anc_db_site  " &
"     INNER JOIN model ON model_chr_data.model_db_site = model.model_db_site AND model_chr_data.model_id = model.model_id " &
"ON ref_belmemex_grp_as_nc_type.as_db_site = model.as_db_site AND ref_belmemex_grp_as_nc_type.as_db_id = model.as_db_id AND " &
"  ref_belmemex_grp_as_nc_type.as_type_code = model.as_type_code AND ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id " &
"INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id "

        ' The 'C' test, the rstat test and the sequence test appear only when filters exist.
        If where_clause <> "" Then
            sql = sql & " where " & removeLastAndORInString(where_clause) & " and model_chr_data.rstat_type_code = 1" &
               " And ref_belmemex_as_nc_type.num_or_chr = 'C' AND ref_belmemex_grp_as_nc_type.np_sum_ordering_seq Is Not Null "
        End If

        If count_only Then
            ret_cnt = _clsDBGlobs.GetCountOnly(sql_connection, sql, True, row_start)
            Return ret_cnt
        Else
            ' The sort is used only in fill mode. The count statement is passed to GetCountOnly
            ' without it.
            sql = sql & " ORDER BY ref_belmemex_grp_as_nc_type.np_sum_ordering_seq"

            sql_comm.CommandText = sql
            sql_comm.Connection = sql_connection

            sql_dataadapter.SelectCommand = sql_comm
            sql_dataadapter.Fill(return_dataset, "q_belmemex_mod_sum_chr")

            Return return_dataset.Tables("q_belmemex_mod_sum_chr").Rows.Count
        End If 'If count_only

    End Function

    ''' <summary>
    ''' Loads aa_user_global rows linked to each model listed in model_filter_dataset, or only the
    ''' empty layout when STRUCTURE_ONLY is 1.
    ''' </summary>
    Public Function q_belmemex_aa_user_global_by_model(sql_connection As SqlClient.SqlConnection,
                                        sql_parameters As Object(,),
                                        return_columns As Object(,),
                                        Optional model_filter_dataset As DataSet = Nothing,
                                        Optional return_dataset As DataSet = Nothing) As Integer

        Dim sql_comm As New SqlCommand
        Dim sql_dataadapter As New SqlDataAdapter
        Dim where_pieces As String
        Dim sql As String
        Dim where_clause As String = ""
        Dim j As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim table_index As Integer

        ' Only COUNT_ONLY and STRUCTURE_ONLY are recognised. Other keys are ignored and add no
        ' filter.
        For j = 0 To UBound(sql_parameters)
            If sql_parameters(j, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(j, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(j, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(j, 1) = 1 Then structure_only = True
                End Select
            End If
        Next

        ' The list starts with an always-false term, so that with no model rows it still forms a
        ' valid condition that matches nothing. Each model row adds one ORed pair.
        where_pieces = "(1 = 2 or "

        ' model_filter_dataset must be supplied, because its first table is read without a check.
        ' Each row needs model_db_site and model_id columns. Example row (S1, 7) adds
        ' "(model.model_db_site = 'S1' and model.model_id = '7') or ".
        For j = 0 To model_filter_dataset.Tables(0).Rows.Count - 1
            where_pieces = where_pieces & "(model.model_db_site = " &
                TextLiteral(model_filter_dataset.Tables(0).Rows(j)("model_db_site")) & " and model.model_id = " &
                TextLiteral(model_filter_dataset.Tables(0).Rows(j)("model_id")) & ") or "
        Next

        where_pieces = removeLastAndORInString(where_pieces) & ")"

        ' A model is linked to its aa_user_global row by matching model.lc_aa_tmp_id to
        ' user_g_aa_id.
        sql = "SELECT  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_user_global inner join model on model.lc_aa_tmp_id=aa_user_global.user_g_aa_id"
        ' STRUCTURE_ONLY ignores the model list and returns no rows, so the filled table carries
        ' only the column layout.
        If structure_only Then
            sql = sql & " where 1 = 2"
        ElseIf where_clause <> "" Then
            sql = sql & " where " & removeLastAndORInString(where_clause) & " and " & where_pieces
        Else
            sql = sql & " where " & where_pieces
        End If

        sql_comm.CommandText = sql
        sql_comm.Connection = sql_connection

        sql_dataadapter.SelectCommand = sql_comm
        ' This Fill overload takes a start record and a maximum record count. table_index is never
        ' set, so it stays 0, and a maximum of 0 loads every row from record 0.
        sql_dataadapter.Fill(return_dataset, 0, table_index, "q_belmemex_aa_user_global_by_model")

        Return return_dataset.Tables("q_belmemex_aa_user_global_by_model").Rows.Count

    End Function

    ''' <summary>
    ''' Trims trailing spaces and bracket-quotes the name with SqlCommandBuilder's default prefix
    ''' and suffix. Example: "model_id " becomes [model_id]. A ] inside the name is doubled.
    ''' </summary>
    Private Shared Function ColumnName(name As Object) As String
        Using builder As New SqlCommandBuilder()
            Return builder.QuoteIdentifier(RTrim(Convert.ToString(name)))
        End Using
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any quote inside it. Example: a'b becomes
    ''' 'a''b'. Numbers also become text, so 5 becomes '5'. A null converts to the empty string and
    ''' gives ''.
    ''' </summary>
    Private Shared Function TextLiteral(value As Object) As String
        Return "'" & Convert.ToString(value).Replace("'", "''") & "'"
    End Function

End Class
End Namespace

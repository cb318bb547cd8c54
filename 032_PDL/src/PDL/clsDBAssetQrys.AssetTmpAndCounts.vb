Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBAssetQrys
    ''' <summary>
    ''' Wraps the value as a T-SQL string literal and doubles each single quote. For example, ab'c
    ''' becomes 'ab''c'. Every filter value is compared as a string literal, numbers included.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As Object) As String
        Return "'" & CStr(value).Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' Trims the name, wraps it in brackets and doubles any closing bracket. For example, " col]x "
    ''' becomes [col]]x].
    ''' </summary>
    Private Shared Function SqlColumnName(ByVal name As Object) As String
        Return "[" & Trim(CStr(name)).Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' sql_parameters is a two-column array: column 0 holds a key or column name and column 1 its
    ''' value. Rows with an empty value are ignored. COUNT_ONLY = 1 returns the count from
    ''' GetCountOnly; otherwise the number of rows in the filled table is returned.
    ''' </summary>
    Function q_belmemex_as_sum_num(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim where_list As String = ""
        Dim sql_str As String
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim return_count_only As Boolean
        Dim loop_count As Integer
        Dim count_only As Integer



        For I = 0 To UBound(sql_parameters, 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If sql_parameters(I, 1) <> "" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    ' The value is compared with 1 under Option Strict Off, so both 1 and "1"
                    ' switch to count-only mode.
                    Case "COUNT_ONLY"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        If sql_parameters(I, 1) = 1 Then
                            return_count_only = True
                        End If

                    ' The key itself becomes the column name under asset.
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "asset." & SqlColumnName(sql_parameters(I, 0)) & " =" & SqlLiteral(sql_parameters(I, 1)) & " and "

                    ' UUID is matched against asset_num_data.asset_UUID, not against a column
                    ' called UUID.
                    Case "UUID"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "asset_num_data.asset_UUID = " & SqlLiteral(sql_parameters(I, 1)) & " and "
                    ' Any other key is used as an asset_num_data column name, bracketed by
                    ' SqlColumnName, and its value becomes a quoted literal.
                    Case Else
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "asset_num_data." & SqlColumnName(sql_parameters(I, 0)) & " =" & SqlLiteral(sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next

        If return_count_only = True Then
            sql_str = "Select count(*) "
        Else
            sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
        End If
        ' The first INNER JOIN's ON clause sits after the nested chain, so that chain is bound
        ' to asset_num_data before ref_belmemex_grp_as_nc_type is matched to it. Moving that ON
        ' clause or reordering these fragments changes which tables each join can see.
        sql_str = sql_str & "from ref_belmemex_grp_as_nc_type INNER JOIN asset_num_data  " & _
                "    LEFT JOIN as_num_dat_type ON asset_num_data.an_type_code = as_num_dat_type.an_type_code AND asset_num_data.an_db_id =as_num_dat_type.an_db_id AND asset_num_data.an_db_site = as_num_dat_type.an_db_site  " & _
                "     LEFT JOIN eng_unit_type ON asset_num_data.eu_type_code = eng_unit_type.eu_type_code AND asset_num_data.eu_db_id =eng_unit_type.eu_db_id AND asset_num_data.eu_db_site = eng_unit_type.eu_db_site  " & _
                "     LEFT JOIN eng_unit_enum ON eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code AND eng_unit_type.eu_db_id =eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site  " & _
                "     LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code  " & _
                "    INNER JOIN ref_belmemex_as_nc_type ON asset_num_data.an_type_code = ref_belmemex_as_nc_type.anc_type_code AND asset_num_data.an_db_id =ref_belmemex_as_nc_type.anc_db_id AND asset_num_data.an_db_site = ref_belmemex_as_nc_type.anc_db_site  " & _
                "     INNER JOIN asset ON asset_num_data.asset_UUID =asset.UUID  ON ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site AND ref_belmemex_grp_as_nc_type.as_db_id =asset.as_db_id AND  " & _
                "     ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code AND ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id "

        If where_list <> "" Then
            where_list = " and " & ClsUtil.removeLastAndORInString(where_list) & " "
        End If
        ' Excluding a NULL np_sum_ordering_seq keeps NULL sort keys out of the ORDER BY appended
        ' below.
        sql_str = sql_str & " where asset_num_data.rstat_type_code = 1 And ref_belmemex_as_nc_type.num_or_chr = 'N'  AND ref_belmemex_grp_as_nc_type.np_sum_ordering_seq Is Not Null " & where_list

        If return_count_only = True Then
            ' The ORDER BY is added only on the fill path, so the count query is sent without one.
            count_only = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, True, loop_count)
            q_belmemex_as_sum_num = count_only
            Exit Function
        Else
            ' Readings come back in np_sum_ordering_seq order, not in the order the filters were
            ' supplied.
            sql_str = sql_str & " ORDER BY ref_belmemex_grp_as_nc_type.np_sum_ordering_seq"

            'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sql_command.CommandText = sql_str
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sql_command.Connection = sql_connection
            'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            da.SelectCommand = sql_command
            ' DataAdapter.Fill throws if return_dataset is left as Nothing, so this optional
            ' argument is required on this path. Fill opens and closes the connection itself if it
            ' is closed.
            da.Fill(return_dataset, "q_belmemex_as_sum_num")
            ' Fill appends to a table of this name that already exists, so this count includes
            ' rows already in that table from earlier calls with the same dataset.
            q_belmemex_as_sum_num = return_dataset.Tables("q_belmemex_as_sum_num").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' "1 = 2" matches no rows, so Fill creates the table with the asset columns but adds no data.
    ''' The result is an empty template, and the return value is 0 unless the table already had
    ''' rows.
    ''' </summary>
    Function q_belmemex_as_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String


        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter

        sql_str = "SELECT * from asset where 1 = 2"

        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.CommandText = sql_str
        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.Connection = sql_connection
        'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        da.SelectCommand = sql_command


        ' Keyed by name, so repeated calls on the same dataset reuse one table.
        da.Fill(return_dataset, "q_belmemex_as_tmp")
        q_belmemex_as_tmp = return_dataset.Tables("q_belmemex_as_tmp").Rows.Count
    End Function
    Function q_belmemex_as_tmp_by_asset_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim where_list As String = ""
        Dim sql_str As String
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter

        'Build the where_clause
        For I = 0 To UBound(sql_parameters, 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If sql_parameters(I, 1) <> "" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                where_list = where_list & "asset." & SqlColumnName(sql_parameters(I, 0)) & "=" & SqlLiteral(sql_parameters(I, 1)) & " and "
            End If
        Next

        ' WHERE is written whether or not any filter was collected, so callers pass at least one
        ' non-empty value. Rows are sorted by group, then by ordering_seq within each group.
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref" & _
            "_belmemex_grp_as_nc_type JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id " & _
            "INNER JOIN ref_belmemex_asset_type ON ref_belmemex_grp_as_nc_type.belmemex_as_type_id" & _
            " =ref_belmemex_asset_type.belmemex_as_type_id  INNER JOIN ref_belmemex_as_nc_type ON ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id INNER JOIN asset ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND ref_BelmeMex_asset_type.as_db_id= asset.as_db_id AND ref_BelmeMex_asset_type.as_type_code = asset.as_type_code  Where " & ClsUtil.removeLastAndORInString(where_list) & " ORDER BY ref_belmemex_groups.group_id, ref_belmemex_grp_as_nc_type.ordering_seq"

        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.CommandText = sql_str
        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.Connection = sql_connection
        'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        da.SelectCommand = sql_command
        da.Fill(return_dataset, "q_belmemex_as_tmp_by_asset_id")
        q_belmemex_as_tmp_by_asset_id = return_dataset.Tables("q_belmemex_as_tmp_by_asset_id").Rows.Count
    End Function
    Function q_belmemex_as_tmp_by_model(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim where_list As String = ""
        Dim sql_str As String
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter


        'Build the where_clause
        For I = 0 To UBound(sql_parameters, 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If sql_parameters(I, 1) <> "" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                where_list = where_list & "model." & SqlColumnName(sql_parameters(I, 0)) & "=" & SqlLiteral(sql_parameters(I, 1)) & " and "
            End If
        Next

        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_belmemex_grp_as_nc_type INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id INNER JOIN ref_belmemex_asset_type ON ref_belmemex_grp_as_nc_type.belmemex_as_type_id = ref_belmemex_asset_type.belmemex_as_type_id INNER JOIN ref_belmemex_as_nc_type ON ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id INNER JOIN model ON ref_BelmeMex_asset_type.as_db_site = model.as_db_site AND ref_BelmeMex_asset_type.as_db_id = model.as_db_id AND ref_BelmeMex_asset_type.as_type_code =model.as_type_code "
        ' With no non-empty filter the WHERE is omitted and every model's rows are returned.
        If where_list <> "" Then
            sql_str = sql_str & " WHERE " & ClsUtil.removeLastAndORInString(where_list)
        End If
        sql_str = sql_str & " ORDER BY ref_belmemex_groups.group_id, ref_belmemex_grp_as_nc_type.ordering_seq"

        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.CommandText = sql_str
        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.Connection = sql_connection
        'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        da.SelectCommand = sql_command
        da.Fill(return_dataset, "q_belmemex_as_tmp_by_model")
        q_belmemex_as_tmp_by_model = return_dataset.Tables("q_belmemex_as_tmp_by_model").Rows.Count
    End Function
    ''' <summary>
    ''' COUNT_ONLY is accepted but ignored here. Item_Count counts the ref_belmemex_asset_group rows
    ''' in each group and asset-type combination.
    ''' </summary>
    Function q_belmemex_groups(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim where_list As String = ""
        Dim sql_str As String
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter

        'Build the where_clause
        For I = 0 To UBound(sql_parameters, 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Select Case UCase(RTrim(sql_parameters(I, 0)))
                ' Matching COUNT_ONLY stops it from being turned into a column filter.
                Case "COUNT_ONLY"
                Case Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    If sql_parameters(I, 1) <> "" Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "ref_belmemex_asset_type." & SqlColumnName(sql_parameters(I, 0)) & "=" & SqlLiteral(sql_parameters(I, 1)) & " and "
                    End If
            End Select
        Next

        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", Count(ref_belmemex_asset_group.group_id) AS 'Item_Count' " & _
        " from ref_belmemex_asset_type INNER JOIN (ref_belmemex_asset_group " & _
        "     INNER JOIN ref_belmemex_groups ON ref_belmemex_asset_group.group_id = ref_belmemex_groups.group_id) ON ref_belmemex_asset_type.belmemex_as_type_id = ref_belmemex_asset_group.belmemex_as_type_id GROUP BY ref_belmemex_groups.group_id, ref_BelmeMex_groups.np_ordering_seq, ref_belmemex_groups.group_name, ref_belmemex_asset_type.as_db_site, ref_belmemex_asset_type.as_db_id, ref_belmemex_asset_type.as_type_code, ref_belmemex_asset_type.belmemex_as_type_id, ref_BelmeMex_groups.gmt_last_updated, ref_BelmeMex_groups.last_upd_db_site, ref_BelmeMex_groups.last_upd_db_id "
        ' The filters go into HAVING, so each key must name one of the grouped
        ' ref_belmemex_asset_type columns: as_db_site, as_db_id, as_type_code or
        ' belmemex_as_type_id. return_columns is limited to grouped columns in the same way.
        If where_list <> "" Then
            ' "HAVING " has no leading space and depends on the trailing space that ends the GROUP
            ' BY text.
            sql_str = sql_str & "HAVING " & ClsUtil.removeLastAndORInString(where_list)
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.CommandText = sql_str
        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.Connection = sql_connection
        'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        da.SelectCommand = sql_command

        da.Fill(return_dataset, "q_belmemex_groups")
        q_belmemex_groups = return_dataset.Tables("q_belmemex_groups").Rows.Count
    End Function
    ''' <summary>
    ''' Returns the asset count itself only in count-only mode. Otherwise the query yields a single
    ''' aggregate row, and the number is in that row, not in the return value.
    ''' </summary>
    Function q_belmemex_asset_count(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String
        Dim where_list As String = ""
        Dim I As Integer
        Dim count_only As Integer
        Dim return_count_only As Boolean
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter

        Try
            'Asset Data
            For I = 0 To sql_parameters.GetUpperBound(0)
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If sql_parameters(I, 1) <> "" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Select Case UCase(RTrim(sql_parameters(I, 0)))
                        Case "COUNT_ONLY"
                            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            If sql_parameters(I, 1) = 1 Then
                                return_count_only = True
                            End If
                        Case Else
                            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            where_list = where_list & "asset." & SqlColumnName(sql_parameters(I, 0)) & "=" & SqlLiteral(sql_parameters(I, 1)) & " and "

                    End Select

                End If
            Next

            If return_count_only = True Then
                ' count(*) counts every matching row, while count(UUID) below skips rows where
                ' UUID is NULL, so the two modes can differ.
                sql_str = "Select count(*) from asset"
            Else
                sql_str = "SELECT count(UUID) FROM asset"
            End If
            If where_list <> "" Then
                sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_list)
            End If

            If return_count_only = True Then
                count_only = _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
                q_belmemex_asset_count = count_only
                Exit Function
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                sql_command.CommandText = sql_str
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                sql_command.Connection = sql_connection

                'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                da.SelectCommand = sql_command


                da.Fill(return_dataset, "asset")
                ' Rows.Count is read from the first table of the dataset. That is the "asset"
                ' table only when the dataset held no table before this call.
                q_belmemex_asset_count = return_dataset.Tables(0).Rows.Count
            End If
        Catch exc As Exception
            Throw exc
        End Try
    End Function
    ''' <summary>
    ''' Fills the chosen asset columns for the matching assets. With no filters, every asset row is
    ''' returned.
    ''' </summary>
    Function q_belmemex_asset_count_by_asset_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String
        Dim where_list As String = ""
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter

        Try
            'Asset Data
            For I = 0 To sql_parameters.GetUpperBound(0)
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If sql_parameters(I, 1) <> "" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    where_list = where_list & "asset." & SqlColumnName(sql_parameters(I, 0)) & "=" & SqlLiteral(sql_parameters(I, 1)) & " and "
                End If
            Next

            sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM asset"
            If where_list <> "" Then
                sql_str = sql_str & " where " & ClsUtil.removeLastAndORInString(where_list)
            End If

            'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sql_command.CommandText = sql_str
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            sql_command.Connection = sql_connection
            'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            da.SelectCommand = sql_command

            da.Fill(return_dataset, "asset")
            ' As above, this counts the dataset's first table, which holds this fill's rows only
            ' if "asset" is that table.
            q_belmemex_asset_count_by_asset_id = return_dataset.Tables(0).Rows.Count
        Catch exc As Exception
            Throw exc
        End Try
    End Function
    Function q_belmemex_asset_count_by_class(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim where_list As String = ""
        Dim segment_where As String = ""
        Dim sql_str As String
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter

        For I = 0 To UBound(sql_parameters, 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If sql_parameters(I, 1) <> "" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Select Case UCase(RTrim(sql_parameters(I, 0)))


                    Case "BELMEMEX_AS_CLASS_ID"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "ref_belmemex_asset_class." & SqlColumnName(sql_parameters(I, 0)) & " = " & SqlLiteral(sql_parameters(I, 1)) & " and "
                    Case "SEGMENT_SITE"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "segment_on_site.site_code = " & SqlLiteral(sql_parameters(I, 1)) & " and "
                    ' Only the value 1 adds a condition. Any other non-empty value leaves both
                    ' linked and unlinked assets in the result.
                    Case "EAM_LINKED_ASSETS"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        If sql_parameters(I, 1) = 1 Then
                            where_list = where_list & "eam_on_segment.segment_UUID is not null and "
                        End If
                    Case Else
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        segment_where = segment_where & "asset_on_segment." & SqlColumnName(sql_parameters(I, 0)) & " = " & SqlLiteral(sql_parameters(I, 1)) & " and "
                End Select
            End If
        Next

        ' asset_on_segment is inner joined, so an asset counts once for each segment link in its
        ' group. Because segment_on_site and eam_on_segment are left joins, assets without them
        ' still count, in groups where site_code or segment_UUID is NULL.
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", COUNT(asset.UUID) AS COUNT " & _
        "FROM ref_BelmeMex_asset_type INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " & _
        "INNER JOIN asset ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND ref_BelmeMex_asset_type.as_db_id = asset.as_db_id AND ref_BelmeMex_asset_type.as_type_code = asset.as_type_code " & _
        "INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID left join eam_on_segment on  eam_on_segment.segment_UUID= segment_on_site.segment_UUID "
        If segment_where <> "" Then
            sql_str = sql_str & "WHERE " & ClsUtil.removeLastAndORInString(segment_where) & " "
        End If
        sql_str = sql_str & "GROUP BY asset.asset_org_site, ref_BelmeMex_asset_class.belmemex_as_class_id, ref_BelmeMex_asset_class.belmemex_as_class_name,  ref_BelmeMex_asset_type.belmemex_as_type_id, ref_BelmeMex_asset_type.belmemex_as_type_name, ref_BelmeMex_asset_type.as_db_site, ref_BelmeMex_asset_type.as_db_id, ref_BelmeMex_asset_type.as_type_code, segment_on_site.site_code, ref_BelmeMex_asset_class.gmt_last_updated, ref_BelmeMex_asset_class.last_upd_db_site, ref_BelmeMex_asset_class.last_upd_db_id, eam_on_segment.segment_UUID  "

        ' The filters are applied in HAVING. BELMEMEX_AS_CLASS_ID, SEGMENT_SITE and
        ' EAM_LINKED_ASSETS map to columns that appear in the GROUP BY list.
        If where_list <> "" Then
            sql_str = sql_str & " HAVING " & ClsUtil.removeLastAndORInString(where_list)
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.CommandText = sql_str
        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.Connection = sql_connection
        'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        da.SelectCommand = sql_command

        da.Fill(return_dataset, "q_belmemex_asset_count_by_class")
        q_belmemex_asset_count_by_class = return_dataset.Tables("q_belmemex_asset_count_by_class").Rows.Count
    End Function
    ''' <summary>
    ''' Rows are ordered by lc_health_level_id from highest to lowest, with ties broken by
    ''' user_tag_ident.
    ''' </summary>
    Function q_belmemex_last_health_level_change(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal assets_list_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim where_list As String = ""
        Dim assetList As String = ""
        Dim sql_str As String
        Dim I As Integer
        Dim sql_command As New SqlCommand
        Dim da As New SqlDataAdapter
        Dim isAssetList As Boolean

        For I = 0 To UBound(sql_parameters, 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If sql_parameters(I, 1) <> "" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Select Case UCase(RTrim(sql_parameters(I, 0)))
                    Case "ISASSETLIST"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        If sql_parameters(I, 1) = 1 Then
                            isAssetList = True
                        Else
                            isAssetList = False
                        End If
                    ' Matching COUNT_ONLY stops it from being treated as an asset column below.
                    Case "COUNT_ONLY"
                    Case "EAM_LINKED_ASSETS"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        If sql_parameters(I, 1) = 1 Then
                            where_list = where_list & "eam_on_segment.segment_UUID is not null and "
                        End If
                    Case "SEGMENT_SITE"
                        ' isAssetList is read while the loop is still running, so SEGMENT_SITE is
                        ' skipped only when ISASSETLIST = 1 comes earlier in sql_parameters. If it
                        ' comes later, the site filter is still added.
                        If Not isAssetList Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            where_list = where_list & "segment_on_site.site_code = " & SqlLiteral(sql_parameters(I, 1)) & " and "
                        End If
                    Case Else
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        where_list = where_list & "asset." & SqlColumnName(sql_parameters(I, 0)) & "= " & SqlLiteral(sql_parameters(I, 1)) & " and "

                End Select
            End If
        Next

        ' With ISASSETLIST = 1, assets_list_dataset must be passed and its first table must have
        ' an asset_UUID column. For example, two rows give an always-false (1 = 0) test and two
        ' parenthesised equality tests joined by " or ", all inside one outer pair of parentheses.
        If isAssetList Then
            assetList = "((1 = 0) or "
            For I = 0 To assets_list_dataset.Tables(0).Rows.Count - 1
                assetList = assetList & "(asset_on_segment.asset_UUID = " & SqlLiteral(assets_list_dataset.Tables(0).Rows(I).Item("asset_UUID").ToString) & ") or "
            Next
            assetList = ClsUtil.removeLastAndORInString(assetList) & ")"


        End If

        ' asset and health_level_type are bound first by the nested ON, then matched to the type.
        ' Being an INNER JOIN, it drops assets whose lc_health_level_id matches no
        ' health_lev_type_code.
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ref_BelmeMex_asset_class INNER JOIN ref_BelmeMex_asset_type ON ref_BelmeMex_asset_class.belmemex_as_class_id = ref_BelmeMex_asset_type.belmemex_as_class_id INNER JOIN asset  " & _
            "    INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND ref_BelmeMex_asset_type.as_db_id = asset.as_db_id AND ref_BelmeMex_asset_type.as_type_code = asset.as_type_code INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID LEFT JOIN segment_on_site ON segment_on_site.segment_UUID = asset_on_segment.segment_UUID left join eam_on_segment on  eam_on_segment.segment_UUID= segment_on_site.segment_UUID "

        If where_list <> "" Then
            If isAssetList Then
                ' In this branch where_list keeps its trailing " and ", which then joins the asset
                ' list on as the last condition. That is why removeLastAndORInString is not called
                ' here.
                where_list = where_list & assetList
            Else
                where_list = ClsUtil.removeLastAndORInString(where_list)
            End If


            ' "where " has no leading space and depends on the trailing space at the end of the
            ' FROM text.
            sql_str = sql_str & "where " & where_list & " ORDER BY asset.lc_health_level_id DESC, asset.user_tag_ident "
        Else
            If isAssetList Then
                sql_str = sql_str & "where " & assetList & " ORDER BY asset.lc_health_level_id DESC, asset.user_tag_ident "
            Else
                sql_str = sql_str & " ORDER BY asset.lc_health_level_id DESC, asset.user_tag_ident "
            End If

        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.CommandText. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.CommandText = sql_str
        'UPGRADE_WARNING: Couldn't resolve default property of object sql_command.Connection. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sql_command.Connection = sql_connection
        'UPGRADE_WARNING: Couldn't resolve default property of object da.SelectCommand. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        da.SelectCommand = sql_command

        da.Fill(return_dataset, "q_belmemex_last_health_level_change")
        q_belmemex_last_health_level_change = return_dataset.Tables("q_belmemex_last_health_level_change").Rows.Count
    End Function
End Class
End Namespace

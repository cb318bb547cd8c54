' Builds and runs SELECT queries against SQL Server for asset plan template data, and each one
' fills a table named after its method in the caller's DataSet and returns that table's row count.
' The filtering methods share one pattern. They walk a two-column array of field name and value
' pairs and skip blank values. They intercept the COUNT_ONLY and STRUCTURE_ONLY names, and turn
' each other name into an equality test on a table chosen by that name, with the value bound as @p
' plus the row index. A STRUCTURE_ONLY value of 1 adds an always-false condition so only the
' column schema comes back, and the two _tmp methods always do this. Column lists come from
' _clsDBGlobs.BuildSelectColumns, and two methods also read a list from a second DataSet's first
' table to add an OR group of bound values.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys
    ''' <summary>
    ''' Returns distinct ts_user_global_num_data rows for the requested columns, reached through
    ''' model and the reading, setup and reference type tables; every filter field that is not a
    ''' flag is compared on ts_user_global_num_data. DISTINCT keeps one row per combination of
    ''' selected columns, since the joins can repeat rows.
    ''' </summary>
    Public Function q_belmemex_ts_user_global_num_data_by_tmp_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal aa_dataset As System.Data.DataSet = Nothing, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim qry_string As String
        Dim qry_where As String = ""
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim tmp_int As Integer
        Dim current_field As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        ' Each row of sql_parameters is (field name, value), and a row whose value equals an empty
        ' string adds nothing. Parameter names use the row index, so rows ("ts_id","42"),
        ' ("unit",""), ("user_g_ts_id","7") bind @p0 and @p2 while @p1 is never created; names
        ' stay unique because each index is used once.
        For tmp_int = 0 To UBound(sql_parameters)
            If Not (sql_parameters(tmp_int, 1) = "") Then
                ' Names are matched after trimming trailing spaces and upper-casing, so
                ' "structure_only " still acts as the flag, while the Case Else branch puts the
                ' raw name into the SQL exactly as given.
                current_field = UCase(RTrim(sql_parameters(tmp_int, 0)))
                Select Case current_field
                    Case "COUNT_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        ' Only a value equal to 1 sets the flag; any other non-blank value, such
                        ' as 0, leaves it off, and the row adds no condition either.
                        If sql_parameters(tmp_int, 1) = 1 Then
                            structure_only = True
                        End If

                    Case Else
                        ' Each condition ends with " and " so the next can follow, and the whole
                        ' string is passed through ClsUtil.removeLastAndORInString when the WHERE
                        ' is assembled. Values are bound as strings through CStr, so SQL Server
                        ' converts them to each column's type.
                        qry_where = qry_where & "ts_user_global_num_data." & sql_parameters(tmp_int, 0) & " = @p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                End Select

            End If

        Next

        ' The user global record joins to model, and its ts_id joins the reading, setup, NC type,
        ' test type, engineering unit, asset, asset type, section and tech tables; INNER JOIN
        ' drops any row lacking a match in any of them.
        qry_string = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_user_global_num_data INNER JOIN model ON ts_user_global_num_data.user_g_ts_id = model.lc_ts_tmp_id INNER JOIN ts_asset_num_data ON ts_user_global_num_data.ts_id = ts_asset_num_data.ts_id INNER JOIN ref_BelmeMex_ts_setup ON ts_asset_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id INNER JOIN asset ON ts_asset_num_data.asset_UUID= asset.UUID  INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_ts_setup.test_type_id = ref_BelmeMex_test_type.test_type_id INNER JOIN eng_unit_type ON ref_BelmeMex_ts_setup.eu_db_site = eng_unit_type.eu_db_site AND ref_BelmeMex_ts_setup.eu_db_id = eng_unit_type.eu_db_id AND ref_BelmeMex_ts_setup.eu_type_code = eng_unit_type.eu_type_code INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id AND ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_test_type.test_type_id = ref_BelmeMex_sect_test_type.test_type_id AND ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_type ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_type.belmemex_tech_class_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id AND ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id"

        ' STRUCTURE_ONLY wins over every filter: 1 = 2 returns no rows, but Fill still creates the
        ' table with the selected columns.
        If structure_only Then
            qry_string = qry_string & " where 1 = 2"
        Else
            ' With no non-blank filter rows, no WHERE is added and every joined row is returned.
            If Not qry_where = "" Then
                qry_string = qry_string & " where " & ClsUtil.removeLastAndORInString(qry_where)
            End If
        End If

        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' Fill starts at record 0, and Nothing as the maximum becomes 0, which means no limit. The
        ' count returned is of the whole named table, so rows already held in a same-named table
        ' of return_dataset are counted too.
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_ts_user_global_num_data_by_tmp_id")
        Return return_dataset.Tables("q_belmemex_ts_user_global_num_data_by_tmp_id").Rows.Count

    End Function

    ''' <summary>
    ''' Returns distinct aa_user_global rows joined to their asset type and to the agent whose
    ''' agent_uuid equals by_agent_uuid; user rows without a matching agent or asset type are
    ''' dropped.
    ''' </summary>
    Public Function q_belmemex_aa_user_by_as_type_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim qry_string As String
        Dim qry_where As String = ""
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim tmp_int As Integer
        Dim current_field As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        For tmp_int = 0 To UBound(sql_parameters)
            If Not (sql_parameters(tmp_int, 1) = "") Then
                current_field = UCase(RTrim(sql_parameters(tmp_int, 0)))
                Select Case current_field
                    Case "COUNT_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            structure_only = True
                        End If

                    ' These three names route the test to the asset type table; they are matched
                    ' case-insensitively here but inserted into the SQL exactly as passed.
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        qry_where = qry_where & " ref_belmemex_asset_type." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                    Case Else
                        qry_where = qry_where & "aa_user_global." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                End Select

            End If

        Next

        qry_string = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_user_global INNER JOIN ref_BelmeMex_asset_type ON aa_user_global.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN agent ON aa_user_global.by_agent_uuid = agent.agent_uuid "

        If structure_only Then
            qry_string = qry_string & " where 1 = 2"
        Else
            If Not qry_where = "" Then
                qry_string = qry_string & " where " & ClsUtil.removeLastAndORInString(qry_where)
            End If
        End If

        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' Callers read the rows from table q_belmemex_aa_user_by_as_type_list in return_dataset;
        ' the return value is only its row count.
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_aa_user_by_as_type_list")
        Return return_dataset.Tables("q_belmemex_aa_user_by_as_type_list").Rows.Count

    End Function

    ''' <summary>
    ''' Ignores sql_parameters and return_columns and runs an always-false SELECT * on aa_asset, so
    ''' the filled table has every aa_asset column and no rows from this query; the result is 0
    ''' unless the same-named table already held rows.
    ''' </summary>
    Public Function q_belmemex_aa_asset_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim qry_string As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        qry_string = "SELECT * FROM aa_asset where 1 = 2"
        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_aa_asset_tmp")

        Return return_dataset.Tables("q_belmemex_aa_asset_tmp").Rows.Count

    End Function

    Public Function q_belmemex_aa_user_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim qry_string As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        ' Same as q_belmemex_aa_asset_tmp, but for aa_user_global.
        qry_string = "SELECT * FROM aa_user_global where 1 = 2"
        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' Its own table name keeps this empty aa_user_global table apart from the aa_asset one, so
        ' both can sit in one dataset.
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_aa_user_tmp")

        Return return_dataset.Tables("q_belmemex_aa_user_tmp").Rows.Count

    End Function

    ''' <summary>
    ''' Returns aa_asset rows for the requested columns, filtered by field conditions on aa_asset
    ''' and, when asset_list_dataset is given, by the asset_UUID values in its first table. Unlike
    ''' the other filtering methods, it has no DISTINCT.
    ''' </summary>
    Public Function q_belmemex_aa_by_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal asset_list_dataset As System.Data.DataSet = Nothing, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim qry_string As String
        Dim qry_where As String = ""
        Dim qry_where_asset_uuids As String = ""
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim tmp_int As Integer
        Dim current_field As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        For tmp_int = 0 To UBound(sql_parameters)
            If Not (sql_parameters(tmp_int, 1) = "") Then
                current_field = UCase(RTrim(sql_parameters(tmp_int, 0)))
                Select Case current_field
                    Case "COUNT_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            structure_only = True
                        End If

                    Case Else
                        qry_where = qry_where & "aa_asset." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                End Select

            End If

        Next
        ' When the list dataset is Nothing, no UUID filter is added. Otherwise each row's
        ' asset_UUID is bound as @u plus its row index, a prefix kept apart from @p, and the tests
        ' are OR-ed. Two rows build "((aa_asset.asset_UUID = @u0) or (aa_asset.asset_UUID = @u1)
        ' or " before the string goes through ClsUtil.removeLastAndORInString and the closing
        ' parenthesis is added.
        If Not (asset_list_dataset Is Nothing) Then
            qry_where_asset_uuids = "("
            For tmp_int = 0 To asset_list_dataset.Tables(0).Rows.Count - 1
                qry_where_asset_uuids = qry_where_asset_uuids & "(aa_asset.asset_UUID = @u" & tmp_int & ") or "
                ' The first table must have an asset_UUID column; ToString sends each value as
                ' text.
                sql_command.Parameters.AddWithValue("@u" & tmp_int, asset_list_dataset.Tables(0).Rows(tmp_int).Item("asset_UUID").ToString)
            Next
            qry_where_asset_uuids = ClsUtil.removeLastAndORInString(qry_where_asset_uuids) & ")"
            ' An empty first table matches no asset.
            If asset_list_dataset.Tables(0).Rows.Count = 0 Then
                qry_where_asset_uuids = "(1 = 2)"
            End If
        End If

        qry_string = "SELECT  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_asset"

        ' STRUCTURE_ONLY skips both the field conditions and the UUID group, including the (1 = 2)
        ' group built from an empty list.
        If structure_only Then
            qry_string = qry_string & " where 1 = 2"
        Else
            If Not qry_where = "" Then
                qry_string = qry_string & " where " & ClsUtil.removeLastAndORInString(qry_where)
            End If
            ' The UUID group is AND-ed after any field conditions, or opens the WHERE when there
            ' are none; which applies is decided by looking for " where " in the text built so
            ' far, giving for example "FROM aa_asset where <field conditions> and (<uuid tests>)".
            If Not qry_where_asset_uuids = "" Then
                If qry_string.ToLower.Contains(" where ") Then
                    qry_string = qry_string & " and " & qry_where_asset_uuids
                Else
                    qry_string = qry_string & " where " & qry_where_asset_uuids
                End If
            End If

        End If

        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_aa_by_asset")
        Return return_dataset.Tables("q_belmemex_aa_by_asset").Rows.Count

    End Function

    ''' <summary>
    ''' Returns distinct aa_belmemex_global rows joined to their asset type and to the agent whose
    ''' agent_uuid equals by_agent_uuid.
    ''' </summary>
    Public Function q_belmemex_aa_tmp_by_belmemex_global(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing) As Integer

        Dim qry_string As String
        Dim qry_where As String = ""
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim tmp_int As Integer
        Dim current_field As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        For tmp_int = 0 To UBound(sql_parameters)
            If Not (sql_parameters(tmp_int, 1) = "") Then
                current_field = UCase(RTrim(sql_parameters(tmp_int, 0)))
                Select Case current_field
                    Case "COUNT_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            structure_only = True
                        End If

                    ' These three fields filter the asset type table. Any other field is taken as
                    ' a column of aa_belmemex_global.
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        qry_where = qry_where & " ref_belmemex_asset_type." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                    Case Else
                        qry_where = qry_where & "aa_belmemex_global." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                End Select

            End If

        Next

        qry_string = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM aa_belmemex_global INNER JOIN ref_BelmeMex_asset_type ON aa_belmemex_global.belmemex_as_type_id = ref_BelmeMex_asset_type.belmemex_as_type_id INNER JOIN agent ON aa_belmemex_global.by_agent_uuid = agent.agent_uuid "

        If structure_only Then
            qry_string = qry_string & " where 1 = 2"
        Else
            If Not qry_where = "" Then
                qry_string = qry_string & " where " & ClsUtil.removeLastAndORInString(qry_where)
            End If
        End If

        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' The table is named after this method, so its rows never mix with the aa_user_global
        ' results in a shared dataset.
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_aa_tmp_by_belmemex_global")
        Return return_dataset.Tables("q_belmemex_aa_tmp_by_belmemex_global").Rows.Count

    End Function

    ''' <summary>
    ''' Returns distinct readings from ts_asset_num_data joined through setup and the reference
    ''' tables. Field conditions are routed to a table by name, and an optional list of section and
    ''' test type pairs adds an OR group. Under STRUCTURE_ONLY it returns the bare ts_asset_num_data
    ''' schema instead of the requested columns.
    ''' </summary>
    Public Function q_belmemex_ts_num_data_by_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As System.Data.DataSet = Nothing, Optional ByVal test_type_list_dataset As DataSet = Nothing) As Integer

        Dim qry_string As String
        Dim qry_where As String = ""
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim tmp_int As Integer
        Dim current_field As String

        Dim sql_adapter As New SqlDataAdapter
        Dim sql_command As New SqlCommand

        For tmp_int = 0 To UBound(sql_parameters)
            If Not (sql_parameters(tmp_int, 1) = "") Then
                current_field = UCase(RTrim(sql_parameters(tmp_int, 0)))
                Select Case current_field
                    Case "COUNT_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(tmp_int, 1) = 1 Then
                            structure_only = True
                        End If

                    ' Asset fields filter the readings table and the tech class id filters the
                    ' tech class table. Every other field is taken as a column of
                    ' ref_BelmeMex_ts_setup.
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        qry_where = qry_where & "ts_asset_num_data." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                    Case "BELMEMEX_TECH_CLASS_ID"
                        qry_where = qry_where & "ref_BelmeMex_tech_class." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                    Case Else
                        qry_where = qry_where & "ref_BelmeMex_ts_setup." & sql_parameters(tmp_int, 0) & "=@p" & tmp_int & " and "
                        sql_command.Parameters.AddWithValue("@p" & tmp_int, CStr(sql_parameters(tmp_int, 1)))

                End Select

            End If

        Next
        ' Each row of the first table adds one section and test type pair, bound as @s and @t plus
        ' its row index. The pairs are OR-ed inside one parenthesised group, and the group follows
        ' any field conditions' trailing " and ", so the two are AND-ed. An empty first table adds
        ' nothing and leaves readings unfiltered, unlike the empty asset list in
        ' q_belmemex_aa_by_asset.
        If Not test_type_list_dataset Is Nothing Then
            If test_type_list_dataset.Tables(0).Rows.Count > 0 Then
                qry_where = qry_where & " ("
                For tmp_int = 0 To test_type_list_dataset.Tables(0).Rows.Count - 1
                    With test_type_list_dataset.Tables(0).Rows(tmp_int)
                        qry_where = qry_where & " (ref_BelmeMex_ts_setup.belmemex_as_sect_id=@s" & tmp_int & " and ref_BelmeMex_ts_setup.test_type_id =@t" & tmp_int & ") "
                        ' Values are passed as read from the dataset, not through CStr, so the
                        ' parameter type follows the dataset column. The section id is read from
                        ' ref_belmemex_as_sect_id and matched against belmemex_as_sect_id.
                        sql_command.Parameters.AddWithValue("@s" & tmp_int, .Item("ref_belmemex_as_sect_id"))
                        ' The section id comes from column ref_belmemex_as_sect_id of the list, so
                        ' that column and test_type_id must both exist in the first table.
                        sql_command.Parameters.AddWithValue("@t" & tmp_int, .Item("test_type_id"))
                    End With
                    ' "or" is placed only between pairs, so two rows give " ( (…=@s0 and … =@t0)
                    ' or  (…=@s1 and … =@t1) )  " with no trailing connector inside the group.
                    If tmp_int < test_type_list_dataset.Tables(0).Rows.Count - 1 Then
                        qry_where = qry_where & " or "
                    End If
                Next
                ' With a pair group present, qry_where ends with this parenthesis rather than "
                ' and ", and it is still passed through ClsUtil.removeLastAndORInString below.
                qry_where = qry_where & ")  "
            End If
        End If

        If structure_only Then
            ' This structure query ignores return_columns and all conditions, so the table gets
            ' every ts_asset_num_data column rather than the joined selection.
            qry_string = "Select * from ts_asset_num_data where 1 = 2"
        Else

            ' Same join chain as q_belmemex_ts_user_global_num_data_by_tmp_id, but starting from
            ' the readings table without the user global and model tables.
            qry_string = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_asset_num_data INNER JOIN ref_BelmeMex_ts_setup ON ts_asset_num_data.ts_id = ref_BelmeMex_ts_setup.ts_id INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id INNER JOIN asset ON ts_asset_num_data.asset_UUID= asset.UUID  INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_ts_setup.test_type_id =ref_BelmeMex_test_type.test_type_id  INNER JOIN eng_unit_type ON ref_BelmeMex_ts_setup.eu_db_site = eng_unit_type.eu_db_site AND ref_BelmeMex_ts_setup.eu_db_id = eng_unit_type.eu_db_id AND ref_BelmeMex_ts_setup.eu_type_code = eng_unit_type.eu_type_code INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code INNER JOIN ref_BelmeMex_as_sect_type ON ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id AND ref_BelmeMex_asset_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id INNER JOIN ref_BelmeMex_sect_test_type ON ref_BelmeMex_test_type.test_type_id = ref_BelmeMex_sect_test_type.test_type_id AND ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_id INNER JOIN ref_BelmeMex_tech_type ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_type.belmemex_tech_class_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id AND ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id"
            If Not qry_where = "" Then
                qry_string = qry_string & " where " & ClsUtil.removeLastAndORInString(qry_where)
            End If
        End If

        sql_command.CommandText = qry_string
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' As in the other methods, the count covers the whole named table, including rows already
        ' present before this Fill.
        sql_adapter.Fill(return_dataset, 0, Nothing, "q_belmemex_ts_num_data_by_asset")

        Return return_dataset.Tables("q_belmemex_ts_num_data_by_asset").Rows.Count

    End Function


End Class
End Namespace

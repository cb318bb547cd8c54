Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBAssetQrys

    ''' <summary>
    ''' Wraps the name in brackets and doubles any closing bracket inside it, so the whole value is
    ''' read as one identifier. For example, a]b becomes [a]]b]. Appending "" turns Nothing into an
    ''' empty string, which yields [], and RTrim removes only trailing blanks.
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal column_name As Object) As String
        ' delimit a column name so it is always read as a single identifier
        Return "[" & RTrim(column_name & "").Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Each row of sql_parameters is one name and value pair: column 0 holds the column name and
    ''' column 1 the value, and UBound reads the first dimension. Rows with an empty or Nothing
    ''' value are skipped. Outside count mode, return_dataset must be supplied. Fill adds rows to
    ''' any existing table of the same name, and the count returned covers every row in that table,
    ''' not only the rows from this call.
    ''' </summary>
    Public Function q_belmemex_section_by_asset_id(
                                                ByVal sql_connection As SqlClient.SqlConnection,
                                                ByVal sql_parameters(,) As Object,
                                                ByVal return_columns(,) As Object,
                                                Optional ByVal return_dataset As DataSet = Nothing
                            ) As Integer
        ' ---------------------------------------------------------------
        ' Query Reference and Asset tables for PdM asset section
        ' by asset id data.
        ' ---------------------------------------------------------------
        Dim sSql As String
        Dim sWhere As String = ""
        Dim i As Integer
        Dim bCount As Boolean
        Dim iCount As Integer
        Dim iRowsAffected As Long

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter

        ' construct where clause from sql_parameters
        For i = 0 To UBound(sql_parameters)

            ' is the user passing this field?
            If sql_parameters(i, 1) <> "" Then

                ' check to see if count_only flag is set
                If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then

                    ' Because Option Strict is Off, a value of 1 given as a number or as the
                    ' string "1" turns on count mode. Any other value leaves it off. A COUNT_ONLY
                    ' row never becomes a filter.
                    If sql_parameters(i, 1) = 1 Then
                        bCount = True
                    End If
                Else
                    ' add the field to the where clause
                    sWhere = sWhere & _
                        "asset." & _
                        QuoteColumnName(sql_parameters(i, 0)) & _
                        " ='" & _
                        Replace(sql_parameters(i, 1) & "", "'", "''") & _
                        "' and "
                End If
            End If
        Next i

        ' now that the dynamic part of the where is built, build the sql string
        sSql = "SELECT DISTINCT " & _
            _clsDBGlobs.BuildSelectColumns(return_columns) & _
            " FROM asset INNER JOIN ref_belmemex_mim_as_type " & _
            "ON asset.as_type_code = ref_belmemex_mim_as_type.as_type_code " & _
            "AND asset.as_db_id =ref_belmemex_mim_as_type.as_db_id " & _
            "AND asset.as_db_site = ref_belmemex_mim_as_type.as_db_site  " & _
            "INNER JOIN ref_belmemex_as_sect_type ON " & _
            "ref_belmemex_mim_as_type.belmemex_as_type_id = ref_belmemex_as_sect_type.belmemex_as_type_id " & _
            "INNER JOIN ref_BelmeMex_section " & _
            "ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " & _
            "INNER JOIN ref_BelmeMex_sect_test_type " & _
            "ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_Id " & _
            "INNER JOIN ref_BelmeMex_tech_class " & _
            "ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "

        ' Add the where clause to sql string
        If sWhere <> "" Then
            ' Every condition built above ends in " and ", so the text always ends with a dangling
            ' "and" before it is passed on.
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere)
        End If

        ' The count path returns before ORDER BY is added, so the count query never carries one.
        If bCount = True Then
            iRowsAffected = _clsDBGlobs.GetCountOnly(sql_connection, sSql, True, iCount)
            Return iRowsAffected
        Else
            ' Add order by
            If sWhere <> "" Then
                ' SQL Server rejects ORDER BY items that are not in a SELECT DISTINCT list. When
                ' any filter is given, return_columns must therefore include belmemex_tech_class_id
                ' and ref_belmemex_as_sect_id. Without filters the rows come back in no set order.
                sSql = sSql & " order by ref_BelmeMex_tech_class.belmemex_tech_class_id, ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id"
            End If

            ' set the command string
            sqlCmd.CommandText = sSql

            ' assign the connection to the command object
            sqlCmd.Connection = sql_connection

            ' make the command object the selectcommand for the data adapter
            sqlDa.SelectCommand = sqlCmd

            ' fill the return dataset with the specified
            ' source table
            sqlDa.Fill(return_dataset, "section_by_asset_id")

            ' return the number of records in the dataset
            Return return_dataset.Tables("section_by_asset_id").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' This works like q_belmemex_section_by_asset_id, but it filters on ref_BelmeMex_mim_as_type
    ''' instead of asset. It can therefore list sections for a type without any asset rows.
    ''' </summary>
    Public Function q_belmemex_section_by_asset_type(
                                                ByVal sql_connection As SqlClient.SqlConnection,
                                                ByVal sql_parameters(,) As Object,
                                                ByVal return_columns(,) As Object,
                                                Optional ByVal return_dataset As DataSet = Nothing
                            ) As Integer
        ' ---------------------------------------------------------------
        ' Query Reference tables for PdM section data
        ' by asset type.
        ' ---------------------------------------------------------------
        Dim sSql As String
        Dim sWhere As String = ""
        Dim i As Integer
        Dim bCount As Boolean
        Dim iCount As Integer
        Dim iRowsAffected As Long

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter

        ' construct where clause from sql_parameters
        For i = 0 To UBound(sql_parameters)

            ' is the user passing this field?
            If sql_parameters(i, 1) <> "" Then

                ' check to see if count_only flag is set
                If UCase(RTrim(sql_parameters(i, 0))) = "COUNT_ONLY" Then

                    If sql_parameters(i, 1) = 1 Then
                        bCount = True
                    End If
                Else
                    ' add the field to the where clause
                    sWhere = sWhere & _
                        "ref_BelmeMex_mim_as_type." & _
                        QuoteColumnName(sql_parameters(i, 0)) & _
                        " = '" & _
                        Replace(sql_parameters(i, 1) & "", "'", "''") & _
                        "' and "
                End If
            End If
        Next i

        ' now that the dynamic part of the where is built, build the sql string
        sSql = "SELECT distinct " & _
            _clsDBGlobs.BuildSelectColumns(return_columns) & _
            " FROM  ref_BelmeMex_mim_as_type " & _
            "INNER JOIN ref_BelmeMex_as_sect_type " & _
            "ON ref_BelmeMex_mim_as_type.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id " & _
            "INNER JOIN ref_BelmeMex_section " & _
            "ON ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id = ref_BelmeMex_section.ref_belmemex_as_sect_id " & _
            "INNER JOIN ref_BelmeMex_sect_test_type " & _
            "ON ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_sect_test_type.belmemex_as_sect_id " & _
            "INNER JOIN ref_BelmeMex_tech_class " & _
            "ON ref_BelmeMex_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id "

        ' Add the where clause to sql string
        If sWhere <> "" Then
            ' As above, the built text always ends with a dangling "and" before it is passed on.
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere)
        End If

        ' The count path returns before ORDER BY is added, so the count query never carries one.
        If bCount = True Then
            iRowsAffected = _clsDBGlobs.GetCountOnly(sql_connection, sSql, True, iCount)
            Return iRowsAffected
        Else
            ' Add order by
            If sWhere <> "" Then
                ' The same rule applies here: with a filter and DISTINCT, return_columns must
                ' carry both ORDER BY columns.
                sSql = sSql & " order by ref_BelmeMex_tech_class.belmemex_tech_class_id, ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id"
            End If

            ' set the command string
            sqlCmd.CommandText = sSql

            ' assign the connection to the command object
            sqlCmd.Connection = sql_connection

            ' make the command object the selectcommand for the data adapter
            sqlDa.SelectCommand = sqlCmd

            ' fill the return dataset with the specified
            ' source table
            sqlDa.Fill(return_dataset, "section_by_asset_type")

            ' return the number of records in the dataset
            Return return_dataset.Tables("section_by_asset_type").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Besides plain asset_on_segment columns, it accepts the keys COUNT_ONLY, MIN_ and
    ''' MAX_GMT_INSTALLED, MIN_ and MAX_GMT_REMOVED and SEGMENT_SITE. Keys are matched without
    ''' regard to case or trailing blanks.
    ''' </summary>
    Public Function query_as_in_sg(
                                    ByVal sql_connection As SqlClient.SqlConnection,
                                    ByVal sql_parameters(,) As Object,
                                    ByVal return_columns(,) As Object,
                                    Optional ByVal return_dataset As DataSet = Nothing
                            ) As Integer

        ' ---------------------------------------------------------------
        ' query asset_on_segment for specified parameters
        ' ---------------------------------------------------------------

        Dim sSql As String = ""
        Dim sWhere As String
        Dim i As Integer
        Dim iRowsAffected As Integer
        Dim bCount As Boolean
        Dim iCount As Integer

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter
        sWhere = ""

        ' construct where clause from sql_parameters
        For i = 0 To UBound(sql_parameters)

            ' is the user passing this field?
            If sql_parameters(i, 1) <> "" Then

                ' check to see if count_only flag is set
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    ' A key is compared after UCase and RTrim, so count_only and "COUNT_ONLY "
                    ' both match.
                    Case "COUNT_ONLY"

                        If sql_parameters(i, 1) = 1 Then
                            bCount = True
                        End If

                    ' the where clause is based on the columns in the asset_on_segment
                    ' database
                    Case "MIN_GMT_INSTALLED"
                        ' Both bounds are inclusive and the value is passed as a quoted literal,
                        ' so SQL Server converts it to the column's type. A value it cannot
                        ' convert makes the whole query fail.
                        sWhere = sWhere & "asset_on_segment.gmt_installed >= '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    Case "MAX_GMT_INSTALLED"
                        sWhere = sWhere & "asset_on_segment.gmt_installed <= '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    Case "MIN_GMT_REMOVED"
                        sWhere = sWhere & "asset_on_segment.gmt_removed >= '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    Case "MAX_GMT_REMOVED"
                        sWhere = sWhere & "asset_on_segment.gmt_removed <= '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    ' This key filters on the site of the segment through segment_on_site, not on
                    ' an asset_on_segment column.
                    Case "SEGMENT_SITE"
                        ' there are a couple of static column names that equal our segment and site fields in 
                        ' database
                        sWhere = sWhere & "segment_on_site.site_code = '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    Case Else
                        ' add the field to the where clause
                        sWhere = sWhere & "asset_on_segment." & QuoteColumnName(sql_parameters(i, 0)) & " = '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "
                End Select
            End If
        Next i

        ' The ON after the ref_BelmeMex_asset_class join belongs to the RIGHT OUTER JOIN opened
        ' before health_level_type. Everything between them forms one nested group that is joined
        ' first, so model and asset_model never remove rows produced by that group.
        If bCount = True Then
            ' Only segment_on_site is joined in count mode. Filters must therefore name
            ' asset_on_segment columns or use SEGMENT_SITE, the only tables this count query can
            ' see.
            sSql = "Select count(*) from asset_on_segment " &
        "left join segment_on_site on segment_on_site.segment_uuid=asset_on_segment.segment_uuid "
        Else
            ' now that the dynamic part of the where is built, build the sql string
            sSql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns) &
            " FROM model INNER JOIN asset_model ON " &
            "model.model_db_site = asset_model.model_db_site AND model.model_db_id = asset_model.model_db_id AND model.model_id = asset_model.model_id " &
            " RIGHT OUTER JOIN health_level_type " &
                    "     INNER JOIN asset ON health_level_type.health_lev_type_code=asset.lc_health_level_id " &
                    "     RIGHT OUTER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " &
                    "     LEFT OUTER JOIN as_readiness_type ON asset.asr_db_id = as_readiness_type.asr_db_id AND asset.asr_db_site = as_readiness_type.asr_db_site AND asset.asr_type_code = as_readiness_type.asr_type_code " &
                    "     LEFT OUTER JOIN asset_type ON asset.as_db_id = asset_type.as_db_id AND asset.as_db_site = asset_type.as_db_site AND asset.as_type_code = asset_type.as_type_code " &
                    "     INNER JOIN ref_BelmeMex_asset_type ON asset_type.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset_type.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset_type.as_type_code = ref_BelmeMex_asset_type.as_type_code " &
                    "     INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id ON asset_model.asset_UUID = asset.UUID " &
                    "LEFT OUTER JOIN manufacturer ON asset.lc_manu_id = manufacturer.lc_manu_id" &
                    " left join ref_asset_type_options on ref_asset_type_options.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id" &
            " left join drive_on_asset on asset.UUID=drive_on_asset.asset_UUID" &
                            " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        End If

        ' The status condition is appended only when at least one filter was given, and it also
        ' closes the trailing "and" left by the loop. With no filter, segment rows of every status
        ' come back unordered.
        If sWhere <> "" Then
            ' add select to sql string
            sSql = sSql & " where " & sWhere & " asset_on_segment.rstat_type_code = 1 "
            ' The count query is returned before any ORDER BY could matter, so it never carries
            ' one.
            If bCount = False Then
                sSql = sSql & " order by asset_on_segment.segment_uuid, asset_on_segment.lc_ordering_seq"
            End If
        End If

        If bCount = True Then
            ' get number of rows in dataset
            iRowsAffected = _clsDBGlobs.GetCountOnly(sql_connection, sSql, False, iCount)
            Return iRowsAffected
        Else
            ' set the command string
            sqlCmd.CommandText = sSql

            ' assign the connection to the command object
            sqlCmd.Connection = sql_connection

            ' make the command object the selectcommand for the data adapter
            sqlDa.SelectCommand = sqlCmd

            ' fill the return dataset with the specified
            ' source table
            sqlDa.Fill(return_dataset, "asset_on_segment")

            ' return the number of records in the dataset
            Return return_dataset.Tables("asset_on_segment").Rows.Count
        End If

    End Function

    ''' <summary>
    ''' The parameters and return columns are ignored. The query matches no rows and only gives the
    ''' dataset the asset_on_segment columns. It returns 0 unless the dataset already held rows in
    ''' that table.
    ''' </summary>
    Public Function q_belmemex_as_in_sg_tmp(
                            ByVal sql_connection As SqlClient.SqlConnection,
                            ByVal sql_parameters(,) As Object,
                            ByVal return_columns(,) As Object,
                            Optional ByVal return_dataset As DataSet = Nothing
                        ) As Integer
        '-----------------------------------------------------------------
        ' open asset_on_segment recordset for belmemex array processing
        '-----------------------------------------------------------------
        Dim sSql As String = ""

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter

        ' read the asset_on_segment table structure but don't select any rows
        sSql = "SELECT * from asset_on_segment where 1 = 2 "

        ' set the command string
        sqlCmd.CommandText = sSql

        ' assign the connection to the command object
        sqlCmd.Connection = sql_connection

        ' make the command object the selectcommand for the data adapter
        sqlDa.SelectCommand = sqlCmd

        ' fill the return dataset with the specified
        ' source table
        sqlDa.Fill(return_dataset, "asset_on_segment")

        ' return the number of records in the dataset
        Return return_dataset.Tables("asset_on_segment").Rows.Count

    End Function

    ''' <summary>
    ''' This query has no count mode. Every row with a value, including any named COUNT_ONLY,
    ''' becomes an equality filter on ref_BelmeMex_as_classifs_subtypes. Rows sharing all selected
    ''' columns are returned once.
    ''' </summary>
    Public Function q_belmemex_as_chr_tmp(
                            ByVal sql_connection As SqlClient.SqlConnection,
                            ByVal sql_parameters(,) As Object,
                            ByVal return_columns(,) As Object,
                            Optional ByVal return_dataset As DataSet = Nothing
                        ) As Integer
        '-----------------------------------------------------------------
        ' open asset_chr_data recordset for belmemex array processing
        '-----------------------------------------------------------------
        Dim sSql As String
        Dim sWhere As String = ""
        Dim i As Integer

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter

        ' construct where clause from sql_parameters
        For i = 0 To UBound(sql_parameters)

            ' is the user passing this field?
            If sql_parameters(i, 1) <> "" Then

                ' add the filed to the where clause
                sWhere = sWhere & "ref_BelmeMex_as_classifs_subtypes." & QuoteColumnName(sql_parameters(i, 0)) & _
                " = '" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "
            End If
        Next i

        ' now that the dynamic part of the where is built, build the sql string
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns) &
            " FROM ref_BelmeMex_as_classifs_subtypes INNER JOIN ref_BelmeMex_asset_NP_chr_props " &
            "     LEFT OUTER JOIN as_chr_dat_type ON ref_BelmeMex_asset_NP_chr_props.ac_type_code = as_chr_dat_type.ac_type_code AND " &
            "         ref_BelmeMex_asset_NP_chr_props.ac_db_id = as_chr_dat_type.ac_db_id AND ref_BelmeMex_asset_NP_chr_props.ac_db_site= as_chr_dat_type.ac_db_site " &
            "      LEFT OUTER JOIN eng_unit_type ON ref_BelmeMex_asset_NP_chr_props.eu_type_code = eng_unit_type.eu_type_code AND" &
            " ref_BelmeMex_asset_NP_chr_props.eu_db_id = eng_unit_type.eu_db_id AND " &
            "         ref_BelmeMex_asset_NP_chr_props.eu_db_site = eng_unit_type.eu_db_site " &
            "ON ref_BelmeMex_as_classifs_subtypes.belmemex_as_type_id= ref_BelmeMex_asset_NP_chr_props.belmemex_as_type_id " &
            " INNER JOIN ref_BelmeMex_as_nc_type ON eng_unit_type.eu_db_site =ref_BelmeMex_as_nc_type.eu_db_site " &
            "AND eng_unit_type.eu_db_id = ref_BelmeMex_as_nc_type.eu_db_id AND  " &
            "     eng_unit_type.eu_type_code = ref_BelmeMex_as_nc_type.eu_type_code AND " &
            "ref_BelmeMex_asset_NP_chr_props.ac_db_site = ref_BelmeMex_as_nc_type.anc_db_site AND " &
            "     ref_BelmeMex_asset_NP_chr_props.ac_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND" &
            " ref_BelmeMex_asset_NP_chr_props.ac_type_code = ref_BelmeMex_as_nc_type.anc_type_code " &
            "INNER JOIN ref_BelmeMex_grp_as_nc_type ON ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = " &
            "ref_BelmeMex_grp_as_nc_type.belmemex_as_nc_type_id AND " &
            "     ref_BelmeMex_as_classifs_subtypes.as_db_site = ref_BelmeMex_grp_as_nc_type.as_db_site AND " &
            "ref_BelmeMex_as_classifs_subtypes.as_db_id = ref_BelmeMex_grp_as_nc_type.as_db_id AND  " &
            "    ref_BelmeMex_as_classifs_subtypes.as_type_code = ref_BelmeMex_grp_as_nc_type.as_type_code "
    If sWhere <> "" Then
            ' As above, the built text always ends with a dangling "and" before it is passed on.
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere)
    End If
    ' This ordering is added whether or not a filter was given. Because the select is DISTINCT,
    ' return_columns must always include group_id and ordering_seq.
    sSql = sSql & " Order by ref_BelmeMex_asset_NP_chr_props.group_id, ref_BelmeMex_grp_as_nc_type.ordering_seq"

        ' set the command string
        sqlCmd.CommandText = sSql

        ' assign the connection to the command object
        sqlCmd.Connection = sql_connection

        ' make the command object the selectcommand for the data adapter
        sqlDa.SelectCommand = sqlCmd

        ' fill the return dataset with the specified
        ' source table
        sqlDa.Fill(return_dataset, "asset_chr_tmp")

        ' return the number of records in the dataset
        Return return_dataset.Tables("asset_chr_tmp").Rows.Count

    End Function

    ''' <summary>
    ''' This mirrors q_belmemex_as_chr_tmp, using the numeric property and data type tables in place
    ''' of the character ones.
    ''' </summary>
    Public Function q_belmemex_as_num_tmp(
                            ByVal sql_connection As SqlClient.SqlConnection,
                            ByVal sql_parameters(,) As Object,
                            ByVal return_columns(,) As Object,
                            Optional ByVal return_dataset As DataSet = Nothing
                        ) As Integer
        '-----------------------------------------------------------------
        ' open asset_num_data tmp recordset for belmemex array processing
        '-----------------------------------------------------------------
        Dim sSql As String
        Dim sWhere As String = ""
        Dim i As Integer

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter

        ' construct where clause from sql_parameters
        For i = 0 To UBound(sql_parameters)

            ' is the user passing this field?
            If sql_parameters(i, 1) <> "" Then

                ' add the filed to the where clause
                sWhere = sWhere & "ref_BelmeMex_as_classifs_subtypes." & QuoteColumnName(sql_parameters(i, 0)) &
                " ='" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

            End If
        Next i

        ' build the sql
        sSql = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns) &
        " FROM ref_BelmeMex_as_classifs_subtypes INNER JOIN ref_BelmeMex_asset_NP_num_props " &
    "     LEFT OUTER JOIN as_num_dat_type ON ref_BelmeMex_asset_NP_num_props.an_type_code = as_num_dat_type.an_type_code AND" &
            " ref_BelmeMex_asset_NP_num_props.an_db_id = as_num_dat_type.an_db_id AND " &
            "         ref_BelmeMex_asset_NP_num_props.an_db_site = as_num_dat_type.an_db_site " &
    "     LEFT OUTER JOIN eng_unit_type ON ref_BelmeMex_asset_NP_num_props.eu_type_code =eng_unit_type.eu_type_code AND" &
            " ref_BelmeMex_asset_NP_num_props.eu_db_id = eng_unit_type.eu_db_id AND " &
            "          ref_BelmeMex_asset_NP_num_props.eu_db_site = eng_unit_type.eu_db_site " &
    "ON ref_BelmeMex_as_classifs_subtypes.belmemex_as_type_id= ref_BelmeMex_asset_NP_num_props.belmemex_as_type_id " &
    " INNER JOIN ref_BelmeMex_as_nc_type ON eng_unit_type.eu_db_site = ref_BelmeMex_as_nc_type.eu_db_site AND " &
            "eng_unit_type.eu_db_id = ref_BelmeMex_as_nc_type.eu_db_id AND " &
            "     eng_unit_type.eu_type_code = ref_BelmeMex_as_nc_type.eu_type_code AND ref_BelmeMex_asset_NP_num_props.an_db_site =ref_BelmeMex_as_nc_type.anc_db_site AND  " &
            "     ref_BelmeMex_asset_NP_num_props.an_db_id = ref_BelmeMex_as_nc_type.anc_db_id AND" &
            " ref_BelmeMex_asset_NP_num_props.an_type_code = ref_BelmeMex_as_nc_type.anc_type_code  " &
    "INNER JOIN ref_BelmeMex_grp_as_nc_type ON ref_BelmeMex_as_nc_type.belmemex_as_nc_type_id = " &
    "ref_BelmeMex_grp_as_nc_type.belmemex_as_nc_type_id AND " &
    "     ref_BelmeMex_as_classifs_subtypes.as_db_site =ref_BelmeMex_grp_as_nc_type.as_db_site AND " &
    "ref_BelmeMex_as_classifs_subtypes.as_db_id = ref_BelmeMex_grp_as_nc_type.as_db_id AND  " &
            "     ref_BelmeMex_as_classifs_subtypes.as_type_code = ref_BelmeMex_grp_as_nc_type.as_type_code  "
        If sWhere <> "" Then
            ' As above, the built text always ends with a dangling "and" before it is passed on.
            sSql = sSql & " where " & ClsUtil.removeLastAndORInString(sWhere)
        End If
        ' This ordering is always applied, so with DISTINCT the return_columns must include
        ' group_id and ordering_seq.
        sSql = sSql & " Order by ref_BelmeMex_asset_NP_num_props.group_id, ref_BelmeMex_grp_as_nc_type.ordering_seq"

        ' set the command string
        sqlCmd.CommandText = sSql

        ' assign the connection to the command object
        sqlCmd.Connection = sql_connection

        ' make the command object the selectcommand for the data adapter
        sqlDa.SelectCommand = sqlCmd

        ' fill the return dataset with the specified
        ' source table
        sqlDa.Fill(return_dataset, "asset_num_tmp")

        ' return the number of records in the dataset
        Return return_dataset.Tables("asset_num_tmp").Rows.Count

    End Function

    ''' <summary>
    ''' AS_DB_SITE, AS_DB_ID and AS_TYPE_CODE are aimed at asset, UUID at
    ''' asset_chr_data.asset_UUID, and any other name at an asset_chr_data column. Outside count
    ''' mode, return_dataset must be supplied.
    ''' </summary>
    Public Function q_belmemex_as_sum_chr(
        ByVal sql_connection As SqlClient.SqlConnection,
        ByVal sql_parameters(,) As Object,
        ByVal return_columns(,) As Object,
        Optional ByVal return_dataset As DataSet = Nothing
    ) As Integer
        '-----------------------------------------------------------------
        'query asset_chr_data for specified parameters
        '-----------------------------------------------------------------
        Dim sSql As String
        Dim sWhere As String = ""
        Dim i As Integer
        Dim iRowsAffected As Integer
        Dim bCount As Boolean

        ' create the command and the data adapter
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter
        Dim iCount As Integer

        ' construct where clause from sql_parameters
        For i = 0 To UBound(sql_parameters)

            ' is the user passing this field?
            If sql_parameters(i, 1) <> "" Then

                ' check to see if count_only flag is set
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"

                        If sql_parameters(i, 1) = 1 Then
                            bCount = True
                        End If

                    ' The asset type info is on asset
                    Case "AS_DB_SITE", "AS_DB_ID", "AS_TYPE_CODE"
                        ' add the field to the where clause
                        sWhere = sWhere &
                            "asset." &
                            QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    ' The caller's key UUID is mapped to asset_UUID, so the caller does not need
                    ' to know the column name in asset_chr_data.
                    Case "UUID"
                        ' add the field to the where clause
                        sWhere = sWhere &
                            "asset_chr_data.asset_UUID = '" &
                            Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "

                    Case Else
                        ' add the field to the where clause
                        sWhere = sWhere &
                            "asset_chr_data." &
                            QuoteColumnName(sql_parameters(i, 0)) & " ='" & Replace(sql_parameters(i, 1) & "", "'", "''") & "' and "
                End Select
            End If
        Next i

        ' now that the dynamic part of the where is built, build the sql string
        If bCount = True Then
            sSql = "Select count(*) "
        Else
            sSql = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns)
        End If
        ' The count query uses the same reference joins as the full select.
        sSql = sSql &
                " from ref_belmemex_grp_as_nc_type INNER JOIN asset_chr_data " &
                " LEFT JOIN as_chr_dat_type ON asset_chr_data.ac_type_code = as_chr_dat_type.ac_type_code AND " &
                "asset_chr_data.ac_db_id = as_chr_dat_type.ac_db_id AND asset_chr_data.ac_db_site= as_chr_dat_type.ac_db_site  " &
                " LEFT JOIN eng_unit_type ON asset_chr_data.eu_type_code = eng_unit_type.eu_type_code AND asset_chr_data.eu_db_id = eng_unit_type.eu_db_id AND " &
                "asset_chr_data.eu_db_site = eng_unit_type.eu_db_site  " &
                "LEFT JOIN eng_unit_enum ON eng_unit_type.eu_type_code = eng_unit_enum.eu_type_code AND eng_unit_type.eu_db_id = eng_unit_enum.eu_db_id AND eng_unit_type.eu_db_site = eng_unit_enum.eu_db_site  " &
                "LEFT JOIN ref_unit_type ON eng_unit_type.ru_type_code = ref_unit_type.ru_type_code  " &
                "INNER JOIN ref_belmemex_as_nc_type ON asset_chr_data.ac_type_code = ref_belmemex_as_nc_type.anc_type_code AND asset_chr_data.ac_db_id =ref_belmemex_as_nc_type.anc_db_id AND " &
                "asset_chr_data.ac_db_site = ref_belmemex_as_nc_type.anc_db_site  " &
                " INNER JOIN asset ON " &
                " asset_chr_data.asset_UUID = asset.UUID " &
                "ON ref_belmemex_grp_as_nc_type.as_db_site = asset.as_db_site AND ref_belmemex_grp_as_nc_type.as_db_id = asset.as_db_id AND " &
                "     ref_belmemex_grp_as_nc_type.as_type_code = asset.as_type_code AND " &
                "ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id = ref_belmemex_as_nc_type.belmemex_as_nc_type_id" &
            " INNER JOIN ref_belmemex_groups ON ref_belmemex_grp_as_nc_type.group_id = ref_belmemex_groups.group_id "

        '----------------------------------------------------------------------------------------
        ' the order of columns here must exactly match the order of columns in clsDBGlobals
        ' numeric reading query, BelmeMex_Asset_Dt_by_Asset_ID, so they can be read directly
        ' into the numeric reading in iBelmeMexCommand class
        '----------------------------------------------------------------------------------------

        ' Add the where clause to sql string
        If sWhere <> "" Then
            ' The status, character-type and summary-sequence conditions are applied only when at
            ' least one filter was given, and they close the trailing "and" left by the loop.
            ' Without filters, rows with a null np_sum_ordering_seq or any status are also
            ' returned.
            sSql = sSql & " where " & sWhere & " asset_chr_data.rstat_type_code = 1 And ref_belmemex_as_nc_type.num_or_chr = 'C' " &
                "AND ref_belmemex_grp_as_nc_type.np_sum_ordering_seq Is Not Null "
        End If

        If bCount = True Then
            ' get number of rows in dataset
            iRowsAffected = _clsDBGlobs.GetCountOnly(sql_connection, sSql, True, iCount)
            Return iRowsAffected
        Else
            ' ORDER BY is added only after the count branch has returned, so the count query never
            ' carries it.
            sSql = sSql & " ORDER BY ref_belmemex_grp_as_nc_type.np_sum_ordering_seq"

            ' set the command string
            sqlCmd.CommandText = sSql

            ' assign the connection to the command object
            sqlCmd.Connection = sql_connection

            ' make the command object the selectcommand for the data adapter
            sqlDa.SelectCommand = sqlCmd

            ' fill the return dataset with the specified
            ' source table
            sqlDa.Fill(return_dataset, "q_belmemex_as_sum_chr")

            ' return the number of records in the dataset
            Return return_dataset.Tables("q_belmemex_as_sum_chr").Rows.Count
        End If

    End Function

End Class
End Namespace

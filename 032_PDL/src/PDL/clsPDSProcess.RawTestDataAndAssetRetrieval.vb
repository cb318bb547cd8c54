' Builds DataSets for test-package and asset requests by running a series of database lookups and
' gathering their tables into one result DataSet. Requests arrive as a two-dimensional string
' array of key/value rows, and changeParams is called with the keys each query takes. The raw-test
' path filters each lookup's rows through a DataTable.Select expression and imports them into
' cloned tables. The asset paths reload a shared level_2_qry_info array from the level-2 XML
' before each query and merge each result into the output. Two update routines pass their
' parameters to the asset database class to move or reorder an asset.
Imports System.Data.SqlClient
Imports belmemex.util
Imports System.IO
Imports belmemex.util.General
Namespace PDL
Partial Public Class clsPDSProcess

#Region "retrieval functions"
    ''' <summary>
    ''' Gathers test events, their numeric data and, unless get_test_event_raw_data is "0", raw data
    ''' and spa peaks into one package. All four come from getListFromDBUsingLookupXML.
    ''' Measurement-location events are added by direct SQL, and a file location on the first event
    ''' row may then fill in raw data. The gmt_last_updated and pending_only keys must be present:
    ''' Array.IndexOf returns -1 for a missing key, and indexing row -1 throws.
    ''' </summary>
    Protected Function getRawTestDataSet(ByVal connection_string As String, ByVal incoming_params(,) As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim incl_raw = True
        Dim loadedDataSet As New DataSet
        Dim dsTestPackage As New DataSet("belmemex_test_package")
        ' incoming_params has three columns per row, so Length / 3 is the row count. For example,
        ' 7 rows give 21 elements, an upper bound of 6 and seven slots, one key per row.
        Dim all_fields(incoming_params.Length / 3 - 1) As String
        Dim count_only = False
        Dim gmt_last_updated As String
        Dim filter_expression As String
        Dim pending_only As Boolean
        Dim i As Integer
        For i = 0 To all_fields.Length - 1
            ' count_only is set only by the exact value "1", and raw data is dropped only by the
            ' exact value "0". Any other value leaves the defaults of counting off and raw data
            ' included.
            If incoming_params(i, 0) = "count_only" And incoming_params(i, 1) = "1" Then count_only = True
            all_fields(i) = incoming_params(i, 0)
            If incoming_params(i, 0) = "get_test_event_raw_data" And incoming_params(i, 1) = "0" Then incl_raw = False
        Next
        gmt_last_updated = incoming_params(Array.IndexOf(all_fields, "gmt_last_updated"), 1)
        filter_expression = ""
        ' CBool on a string accepts True/False or a numeric string, where nonzero means True. A
        ' value it cannot convert throws before the Try block is reached.
        pending_only = CBool(incoming_params(Array.IndexOf(all_fields, "pending_only"), 1))
        ' pending_only takes precedence, so gmt_last_updated is ignored when it is set. If neither
        ' applies, filter_expression stays empty, and Select("") returns every row.
        If pending_only Then
            filter_expression = "lc_ispending IN (1,2,3)"
        ElseIf gmt_last_updated.Length <> 0 Then
            filter_expression = "gmt_last_updated > '" & gmt_last_updated & "'"
        End If

        Try
            ' params is reused for the test-event, raw-data and spa-peak lookups. The numeric-data
            ' lookup gets its own set, built with show_all in place of count_only.
            Dim params = changeParams(incoming_params,
                                      {"asset_org_site",
                                       "asset_UUID",
                                       "belmemex_as_sect_id",
                                       "test_type_id",
                                       "min_gmt_event",
                                       "max_gmt_event",
                                       "count_only"})
            ' row_count is passed ByRef to every lookup below, so the caller sees whatever the
            ' last lookup to run leaves in it.
            loadedDataSet = getListFromDBUsingLookupXML("getBelmeMexTestEventByAsset", connection_string, params, level_2_qry_xml, row_count)
            loadedDataSet.Tables(0).TableName = "belmemex_test_event"
            ' A count request returns the loaded DataSet as it is, with only the table renamed. No
            ' filter is applied and no other lookup runs.
            If count_only Then Return loadedDataSet
            ' Clone copies the schema without rows, so the package holds only the rows that pass
            ' filter_expression. The table goes in under the name belmemex_test_event, which the
            ' file-location check at the end looks up.
            dsTestPackage.Tables.Add(loadedDataSet.Tables(0).Clone)
            Dim currentRows As DataRow() = loadedDataSet.Tables(0).Select(filter_expression)
            For Each currentRow As DataRow In currentRows
                dsTestPackage.Tables(loadedDataSet.Tables(0).TableName).ImportRow(currentRow)
            Next

            Dim fields As String() = {"asset_org_site",
                                          "asset_UUID",
                                          "belmemex_as_sect_id",
                                          "test_type_id",
                                          "min_gmt_event",
                                          "max_gmt_event",
                                          "show_all"}
            Dim param_array As String(,) = changeParams(incoming_params, fields)

            loadedDataSet = getListFromDBUsingLookupXML("getBelmeMexTestEventNumData", connection_string, param_array, level_2_qry_xml, row_count)
                ' The numeric-data lookup runs regardless of the raw-data flag and uses the same
                ' filter as the events.
                loadedDataSet.Tables(0).TableName = "belmemex_test_event_num_data"
                dsTestPackage.Tables.Add(loadedDataSet.Tables(0).Clone)
                currentRows = loadedDataSet.Tables(0).Select(filter_expression)
                For Each currentRow As DataRow In currentRows
                    dsTestPackage.Tables(loadedDataSet.Tables(0).TableName).ImportRow(currentRow)
                Next

            If incl_raw Then
                loadedDataSet = getListFromDBUsingLookupXML("getBelmeMexTestRawData", connection_string, params, level_2_qry_xml, row_count)
                loadedDataSet.Tables(0).TableName = "belmemex_sp_raw_data"
                ' The spa-peak lookup is nested inside this check. If the raw-data table is not
                ' accepted, the peaks are not fetched either.
                If isValidDatatable(loadedDataSet.Tables(0)) Then
                    ' The conversion runs before Clone, so the schema copied into the package
                    ' reflects whatever the conversion does to the raw_data column.
                    convertBinarytoBase64(loadedDataSet, "raw_data")
                    dsTestPackage.Tables.Add(loadedDataSet.Tables(0).Clone)
                    currentRows = loadedDataSet.Tables(0).Select(filter_expression)
                    For Each currentRow As DataRow In currentRows
                        dsTestPackage.Tables(loadedDataSet.Tables(0).TableName).ImportRow(currentRow)
                    Next
                    loadedDataSet = getListFromDBUsingLookupXML("getBelmeMexSpaPeak", connection_string, params, level_2_qry_xml, row_count)
                    Dim qBelmemexSpaPeak As DataTable = loadedDataSet.Tables(0)
                    qBelmemexSpaPeak.TableName = "q_belmemex_spa_peak"
                    If isValidDatatable(qBelmemexSpaPeak) Then
                        dsTestPackage.Tables.Add(qBelmemexSpaPeak.Clone)
                        currentRows = qBelmemexSpaPeak.Select(filter_expression)
                        For Each currentRow As DataRow In currentRows
                            dsTestPackage.Tables(qBelmemexSpaPeak.TableName).ImportRow(currentRow)
                        Next
                    End If

                End If

            End If
            ' The measurement locations are chosen by the request's asset, section and test-type
            ' values, passed positionally to getMeasLocs.
            Dim measLocDS = getMeasLocs(connection_string,
                                        incoming_params(Array.IndexOf(all_fields, "asset_org_site"), 1),
                                        incoming_params(Array.IndexOf(all_fields, "asset_UUID"), 1),
                                        incoming_params(Array.IndexOf(all_fields, "belmemex_as_sect_id"), 1),
                                        incoming_params(Array.IndexOf(all_fields, "test_type_id"), 1)
                                        )
            If isValidDataset(measLocDS) Then
                Dim qBelmemexMeasLoc As DataTable = measLocDS.Tables(0)
                If isValidDatatable(qBelmemexMeasLoc) Then
                    For Each dr As DataRow In measLocDS.Tables(0).Rows
                        ' For each location, events at exactly min_gmt_event that were updated
                        ' after gmt_last_updated are fetched. Merge creates the meas_event table
                        ' on first use and adds each further location's rows to it.
                        loadedDataSet = getMeasEvent(connection_string, CStr(dr("meas_loc_site")), dr("meas_loc_UUID").ToString, incoming_params(Array.IndexOf(all_fields, "min_gmt_event"), 1), gmt_last_updated)
                        If isValidDataset(loadedDataSet) Then
                            dsTestPackage.Merge(loadedDataSet)
                        End If
                        ' The numeric data for the same location and event time goes through the
                        ' same merge into a mevent_num_data table.
                        loadedDataSet = getMeventNumData(connection_string, CStr(dr("meas_loc_site")), dr("meas_loc_UUID").ToString, incoming_params(Array.IndexOf(all_fields, "min_gmt_event"), 1), gmt_last_updated)
                        If isValidDataset(loadedDataSet) Then
                            dsTestPackage.Merge(loadedDataSet)
                        End If
                    Next
                End If
            End If
            ' Only the first event row's file location is consulted. The checks stop on an empty
            ' table, a missing column or a DBNull value, and loadRawDataFromFile is then never
            ' called.
            If dsTestPackage.Tables("belmemex_test_event").Rows.Count > 0 Then
                If dsTestPackage.Tables("belmemex_test_event").Columns.Contains("raw_data_file_location") Then
                    If Not dsTestPackage.Tables("belmemex_test_event").Rows(0).Item("raw_data_file_location") Is DBNull.Value Then
                        loadRawDataFromFile(dsTestPackage.Tables("belmemex_test_event").Rows(0).Item("raw_data_file_location").ToString, dsTestPackage, "belmemex_sp_raw_data", "raw_data")
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return dsTestPackage
    End Function
    ''' <summary>
    ''' Lists the site and UUID of each measurement location linked through ref_BelmeMex_test_mloc
    ''' to the given asset, section and test type, in a table named meas_location.
    ''' </summary>
    Private Function getMeasLocs(ByVal connection_string As String, ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String) As DataSet
        Dim loadedDataSet As New DataSet
        Dim sqlString As String = ""
        Try
            sqlString = "SELECT meas_location.meas_loc_site, meas_location.UUID as meas_loc_UUID FROM ref_BelmeMex_test_mloc " &
                "INNER JOIN meas_location " &
                "ON ref_BelmeMex_test_mloc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id " &
                "WHERE (meas_location.asset_UUID = @asset_UUID) " &
                "AND (ref_BelmeMex_test_mloc.belmemex_as_sect_id = @belmemex_as_sect_id) " &
                "AND (ref_BelmeMex_test_mloc.test_type_id = @test_type_id)"
            Using cn As SqlConnection = initializeConnection(connection_string)
            Dim da As New SqlDataAdapter(sqlString, cn)
            ' If(x, "") turns a Nothing argument into an empty string before it reaches
            ' AddWithValue, and the same pattern is used for each parameter.
            da.SelectCommand.Parameters.AddWithValue("@asset_UUID", If(asset_UUID, ""))
            da.SelectCommand.Parameters.AddWithValue("@belmemex_as_sect_id", If(belmemex_as_sect_id, ""))
            da.SelectCommand.Parameters.AddWithValue("@test_type_id", If(test_type_id, ""))
            da.Fill(loadedDataSet, "meas_location")
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return loadedDataSet
    End Function
    ''' <summary>
    ''' Returns the meas_event rows for one measurement location whose gmt_event equals the given
    ''' time and whose gmt_last_updated is later than the given value, in a table named meas_event.
    ''' </summary>
    Private Function getMeasEvent(ByVal connection_string As String, ByVal meas_loc_site As String, ByVal meas_loc_UUID As String, ByVal gmt_event As String, Optional ByVal gmt_last_updated As String = "") As DataSet
        Dim measEventDS As New DataSet
        Dim sqlString As String = ""
        Try
            ' gmt_event is matched exactly, not as a range, so only events at that single time are
            ' returned.
            sqlString = "SELECT meas_event.* FROM meas_event WHERE (meas_loc_UUID = @meas_loc_UUID) " &
                "AND (gmt_event = @gmt_event) " &
                "AND (gmt_last_updated > @gmt_last_updated)"
            Using cn As SqlConnection = initializeConnection(connection_string)
            Dim da As New SqlDataAdapter(sqlString, cn)
            da.SelectCommand.Parameters.AddWithValue("@meas_loc_UUID", If(meas_loc_UUID, ""))
            da.SelectCommand.Parameters.AddWithValue("@gmt_event", If(gmt_event, ""))
            da.SelectCommand.Parameters.AddWithValue("@gmt_last_updated", If(gmt_last_updated, ""))
            da.Fill(measEventDS, "meas_event")
            cn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return measEventDS

    End Function
    ''' <summary>
    ''' Same query shape as getMeasEvent, but it reads mevent_num_data and fills a table of that
    ''' name. The table name is what lets the caller's Merge keep the two result sets apart.
    ''' </summary>
    Private Function getMeventNumData(ByVal connection_string As String, ByVal meas_loc_site As String, ByVal meas_loc_UUID As String, ByVal gmt_event As String, Optional ByVal gmt_last_updated As String = "") As DataSet
        Dim measEventDS As New DataSet
        Dim sqlString As String = ""
        Try
            sqlString = "SELECT mevent_num_data.* FROM mevent_num_data WHERE (meas_loc_UUID = @meas_loc_UUID) " &
                "AND (gmt_event = @gmt_event) " &
                "AND (gmt_last_updated > @gmt_last_updated)"
            Using cn As SqlConnection = initializeConnection(connection_string)
            Dim da As New SqlDataAdapter(sqlString, cn)
            da.SelectCommand.Parameters.AddWithValue("@meas_loc_UUID", If(meas_loc_UUID, ""))
            da.SelectCommand.Parameters.AddWithValue("@gmt_event", If(gmt_event, ""))
            da.SelectCommand.Parameters.AddWithValue("@gmt_last_updated", If(gmt_last_updated, ""))
            da.Fill(measEventDS, "mevent_num_data")
            cn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return measEventDS

    End Function

    ''' <summary>
    ''' Loads TestEventTemplate.xml from the Req folder beside the assembly. For each request key
    ''' that names a column of the first table, it overwrites that column in row 0 with the value.
    ''' The template must hold at least one row, and keys with no matching column are ignored.
    ''' </summary>
    Protected Function generateTestEventTemplate(ByRef incoming_params As String(,)) As BelmemexDataset
        Dim dsTestEventTemplate As New BelmemexDataset("belmemex_test")
        dsTestEventTemplate.ReadXml(System.IO.Path.Combine(_assemblyLocation, "Req", "TestEventTemplate.xml"))
        ' Length / 3 is the row count of the three-column parameter array, so the loop visits each
        ' key/value row once.
        For i As Integer = 0 To incoming_params.Length / 3 - 1
            If dsTestEventTemplate.Tables(0).Columns.Contains(incoming_params(i, 0)) Then
                dsTestEventTemplate.Tables(0).Rows(0)(incoming_params(i, 0)) = incoming_params(i, 1)
            End If
        Next
        Return dsTestEventTemplate
    End Function

    ''' <summary>
    ''' Collects an asset with its numeric and character data, its group membership, its drives, the
    ''' name-plate value list and its groups. Each query writes into one scratch DataSet that is
    ''' merged into dsAssets and cleared before the next query.
    ''' </summary>
    Protected Function getAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim dsAssets As New BelmemexDataset
        Dim loadedDataset As New BelmemexDataset
        'select asset, asset_num_data, asset_chr_data, asset_in_sg
        Dim fields As String() = {"asset_org_site", "asset_UUID", "as_db_site", "as_db_id", "as_type_code"}
        ' Each query gets the key set it uses. The asset, numeric and character queries take the
        ' five-key set, group membership takes site and UUID, drives take UUID only, and groups
        ' take the three database keys.
        Dim param_array As String(,) = changeParams(incoming_params, fields)
        Dim param_array_1 As String(,) = changeParams(incoming_params, {"asset_org_site", "asset_UUID"})
        Dim param_array_2 As String(,) = changeParams(incoming_params, {"as_db_site", "as_db_id", "as_type_code"})
        Dim param_array_4 As String(,) = changeParams(incoming_params, {"asset_UUID"})
        Dim level_2_qry_info(,) As Object = Nothing
        Dim cn As New SqlConnection
        Try
            cn = General.initializeConnection(connection_string)
            ' level_2_qry_info is shared, so each getQueryInfoFromXML call must come directly
            ' before the query it configures. Reordering the pairs would run a query with another
            ' query's settings.
            getQueryInfoFromXML("query_as", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.query_as(cn, param_array, level_2_qry_info, loadedDataset) 'asset
            dsAssets.Merge(loadedDataset)
            ' Clear removes rows but keeps the tables, so later merges carry earlier schemas with
            ' no rows. Without it, rows already merged would be merged again.
            loadedDataset.Clear()
            getQueryInfoFromXML("query_as_num_data", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.query_as_num_data(cn, param_array, level_2_qry_info, loadedDataset) 'asset_num_data
            If General.isValidDataset(loadedDataset) Then
                If General.isValidDatatable(loadedDataset.Tables("query_as_num_data")) Then
                    ' The data_value column is added when the numeric-data query did not return
                    ' one, so the merged table always has it once the table holds rows.
                    If Not loadedDataset.Tables("query_as_num_data").Columns.Contains("data_value") Then
                        loadedDataset.Tables("query_as_num_data").Columns.Add("data_value")
                    End If
                End If
            End If
            dsAssets.Merge(loadedDataset)
            loadedDataset.Clear()
            getQueryInfoFromXML("query_as_chr_data", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.query_as_chr_data(cn, param_array, level_2_qry_info, loadedDataset) 'asset_chr_data
            If General.isValidDataset(loadedDataset) Then
                If General.isValidDatatable(loadedDataset.Tables("query_as_chr_data")) Then
                    If Not loadedDataset.Tables("query_as_chr_data").Columns.Contains("data_value") Then
                        loadedDataset.Tables("query_as_chr_data").Columns.Add("data_value")
                    End If
                End If
            End If

            dsAssets.Merge(loadedDataset)
            loadedDataset.Clear()
            getQueryInfoFromXML("query_as_in_sg", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.query_as_in_sg(cn, param_array_1, level_2_qry_info, loadedDataset) 'asset_in_sg
            dsAssets.Merge(loadedDataset)
            loadedDataset.Clear()

            getQueryInfoFromXML("q_drive_on_asset", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_drive_on_asset(cn, param_array_4, level_2_qry_info, loadedDataset)
            dsAssets.Merge(loadedDataset)
            loadedDataset.Clear()

            getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, level_2_qry_info)
            ' The value-list query gets an empty parameter array, so its result does not depend on
            ' the request.
            _clsDBAsset.q_belmemex_np_value_list(cn, New String(,) {}, level_2_qry_info, loadedDataset)
            dsAssets.Merge(loadedDataset)
            loadedDataset.Clear()

            getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_belmemex_groups(cn, param_array_2, level_2_qry_info, loadedDataset)
            dsAssets.Merge(loadedDataset)
            loadedDataset.Clear()
            Return dsAssets

        Catch ex As Exception
            ex.Source = "getAsset"
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns an empty search-filter schema of six tables, all with string columns. Their names
    ''' are the same six that getAssetListByAdvancedSearch looks for in search_filter_dataset, so a
    ''' caller can fill this template and pass it back.
    ''' </summary>
    Protected Function getAdvancedAssetSearchTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim dsGetAdvancedAssetSearch As New DataSet("AdvancedAssetSearchTemplate")
        Try
            'Create tables and add any key columns
            dsGetAdvancedAssetSearch.Tables.Add("dsNPNum")
            dsGetAdvancedAssetSearch.Tables("dsNPNum").Columns.Add("as_nc_type_id", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNPNum").Columns.Add("data_value", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNPNum").Columns.Add("constraint", GetType(String))
            dsGetAdvancedAssetSearch.Tables.Add("dsNPChr")
            dsGetAdvancedAssetSearch.Tables("dsNPChr").Columns.Add("as_nc_type_id", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNPChr").Columns.Add("data_value", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNPChr").Columns.Add("constraint", GetType(String))
            dsGetAdvancedAssetSearch.Tables.Add("dsNumData")
            dsGetAdvancedAssetSearch.Tables("dsNumData").Columns.Add("belmemex_mloc_base_type_id", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNumData").Columns.Add("data_value", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNumData").Columns.Add("constraint", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNumData").Columns.Add("multi_mloc_type", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsNumData").Columns.Add("belmemex_mloc_type_id", GetType(String))
            dsGetAdvancedAssetSearch.Tables.Add("dshealthLevel")
            dsGetAdvancedAssetSearch.Tables("dshealthLevel").Columns.Add("lc_health_level_id", GetType(String))
            dsGetAdvancedAssetSearch.Tables.Add("dsAssetList")
            dsGetAdvancedAssetSearch.Tables("dsAssetList").Columns.Add("asset_org_site", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsAssetList").Columns.Add("asset_UUID", GetType(String))
            dsGetAdvancedAssetSearch.Tables.Add("dsAssetData")
            dsGetAdvancedAssetSearch.Tables("dsAssetData").Columns.Add("field_string", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsAssetData").Columns.Add("data_value", GetType(String))
            dsGetAdvancedAssetSearch.Tables("dsAssetData").Columns.Add("constraint", GetType(String))

        Catch ex As Exception
            ex.Source = "getAdvancedAssetSearchTemplate"
            Throw ex
        End Try
        Return dsGetAdvancedAssetSearch
    End Function
    ''' <summary>
    ''' Runs the motor search with optional filter tables taken from search_filter_dataset. It
    ''' stores the search's return value in row_count as a string and returns the assets the search
    ''' writes into assetDs.
    ''' </summary>
    Friend Function getAssetListByAdvancedSearch(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String, ByRef search_filter_dataset As DataSet) As DataSet
        Dim assetDs As New DataSet
        Dim cn As New SqlConnection
        Dim level_2_qry_info(,) As Object = Nothing
        Try
            cn = General.initializeConnection(connection_string)
            Dim dsNPNum As DataSet = Nothing
            Dim dsNPChr As DataSet = Nothing
            Dim dsNumData As DataSet = Nothing
            Dim dshealthLevel As DataSet = Nothing
            Dim dsAssetList As DataSet = Nothing
            Dim dsAssetData As DataSet = Nothing
            ' Each filter table is copied into its own DataSet only when it exists and has rows.
            ' Otherwise its variable stays Nothing, and it is passed to the search as Nothing.
            If Not search_filter_dataset Is Nothing Then
                If search_filter_dataset.Tables.Contains("dsNPNum") Then
                    If search_filter_dataset.Tables("dsNPNum").Rows.Count > 0 Then
                        dsNPNum = copyTableToNewDataset(search_filter_dataset.Tables("dsNPNum"), "NewDataSet")
                    End If
                End If
                If search_filter_dataset.Tables.Contains("dsNPChr") Then
                    If search_filter_dataset.Tables("dsNPChr").Rows.Count > 0 Then
                        dsNPChr = copyTableToNewDataset(search_filter_dataset.Tables("dsNPChr"), "NewDataSet")
                    End If
                End If
                If search_filter_dataset.Tables.Contains("dsNumData") Then
                    If search_filter_dataset.Tables("dsNumData").Rows.Count > 0 Then
                        dsNumData = copyTableToNewDataset(search_filter_dataset.Tables("dsNumData"), "NewDataSet")
                    End If
                End If
                If search_filter_dataset.Tables.Contains("dshealthLevel") Then
                    If search_filter_dataset.Tables("dshealthLevel").Rows.Count > 0 Then
                        dshealthLevel = copyTableToNewDataset(search_filter_dataset.Tables("dshealthLevel"), "NewDataSet")
                    End If
                End If
                If search_filter_dataset.Tables.Contains("dsAssetList") Then
                    If search_filter_dataset.Tables("dsAssetList").Rows.Count > 0 Then
                        dsAssetList = copyTableToNewDataset(search_filter_dataset.Tables("dsAssetList"), "NewDataSet")
                    End If
                End If
                If search_filter_dataset.Tables.Contains("dsAssetData") Then
                    If search_filter_dataset.Tables("dsAssetData").Rows.Count > 0 Then
                        dsAssetData = copyTableToNewDataset(search_filter_dataset.Tables("dsAssetData"), "NewDataSet")
                    End If
                End If

            End If
            ' The query settings are loaded into level_2_qry_info first because the search call
            ' reads them.
            getQueryInfoFromXML("q_belmemex_motor_search", level_2_qry_xml, level_2_qry_info)
            row_count = CStr(_clsDBTest.q_belmemex_motor_search(cn, incoming_params, level_2_qry_info, dsAssetData, dsNPNum, dsNPChr, dsNumData, dshealthLevel, assetDs))
        Catch ex As Exception
            ex.Source = "getAdvancedAssetSearchTemplate"
            Throw ex
        End Try

        Return assetDs
    End Function
    ''' <summary>
    ''' Builds a blank asset template from a series of template and reference queries, all merged
    ''' into one BelmemexDataset through a scratch DataSet that is cleared after each step. The ts
    ''' queries and the drive query get the fixed structure_only parameter instead of request
    ''' values.
    ''' </summary>
    Protected Function getAssetTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim dsMultiPurposeTemplate As New BelmemexDataset
        Dim loadedDataSet As New BelmemexDataset
        Dim fields As String() = {"as_db_site", "as_db_id", "as_type_code"}
        Dim param_array As String(,) = changeParams(incoming_params, fields)
        Dim param_array_8 As String(,) = changeParams(incoming_params, {"belmemex_g_aa_id"})
        Dim level_2_qry_info(,) As Object = Nothing
        Dim cn As New SqlConnection
        ' These string columns are added to the numeric and character template tables when
        ' missing, so every template row can hold a value, identity, update stamp and pending
        ' flag.
        Dim fields_to_add_to_stale_pass As String() = {"data_value", "asset_org_site", "UUID", "as_type_code", "gmt_last_updated", "last_upd_db_site", "last_upd_db_id", "lc_ispending"}
        Try
            cn = General.initializeConnection(connection_string)

            getQueryInfoFromXML("q_belmemex_as_tmp", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_belmemex_as_tmp(cn, param_array, level_2_qry_info, loadedDataSet)
            ' The rename must happen before Merge, because Merge matches tables by name and the
            ' result is expected under asset.
            loadedDataSet.Tables("q_belmemex_as_tmp").TableName = "asset"
            ' lc_ispending is added as a column with no type given. That makes it a string column,
            ' like the others added below.
            If Not loadedDataSet.Tables("asset").Columns.Contains("lc_ispending") Then loadedDataSet.Tables("asset").Columns.Add("lc_ispending")
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_belmemex_as_num_tmp", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_belmemex_as_num_tmp(cn, param_array, level_2_qry_info, loadedDataSet)
            For Each column_name As String In fields_to_add_to_stale_pass
                ' The lookup by the name asset_num_tmp expects the numeric-template query to
                ' return a table of that name. If it does not, the lookup yields Nothing and this
                ' line throws.
                If Not loadedDataSet.Tables("asset_num_tmp").Columns.Contains(column_name) Then loadedDataSet.Tables("asset_num_tmp").Columns.Add(column_name, GetType(String))
            Next

            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()


            getQueryInfoFromXML("q_belmemex_as_chr_tmp", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_belmemex_as_chr_tmp(cn, param_array, level_2_qry_info, loadedDataSet)
            For Each column_name As String In fields_to_add_to_stale_pass
                If Not loadedDataSet.Tables("asset_chr_tmp").Columns.Contains(column_name) Then loadedDataSet.Tables("asset_chr_tmp").Columns.Add(column_name, GetType(String))
            Next

            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()


            getQueryInfoFromXML("q_belmemex_aa_asset_tmp", level_2_qry_xml, level_2_qry_info)
            _clsDBTest.q_belmemex_aa_asset_tmp(cn, param_array, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            ' A one-row, three-column array holding the single key structure_only with the value
            ' "1", in the same key/value layout the other parameter arrays use.
            Dim param_array_9(0, 2) As String
            param_array_9(0, 0) = "structure_only"
            param_array_9(0, 1) = "1"
            param_array_9(0, 2) = "1"
            getQueryInfoFromXML("q_belmemex_ts_num_data_by_asset", level_2_qry_xml, level_2_qry_info)
            ' Each ts query here also takes a fifth argument, passed as Nothing.
            _clsDBTest.q_belmemex_ts_num_data_by_asset(cn, param_array_9, level_2_qry_info, loadedDataSet, Nothing)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_belmemex_ts_probe", level_2_qry_xml, level_2_qry_info)
            _clsDBTest.q_belmemex_ts_probe(cn, param_array_9, level_2_qry_info, loadedDataSet, Nothing)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_belmemex_ts_test_locations_by_asset_id", level_2_qry_xml, level_2_qry_info)
            _clsDBTest.q_belmemex_ts_test_locations_by_asset_id(cn, param_array_9, level_2_qry_info, loadedDataSet, Nothing)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()


            getQueryInfoFromXML("q_belmemex_as_in_sg_tmp", level_2_qry_xml, level_2_qry_info)
            ' The group-membership template and the manufacturer list take empty parameter arrays,
            ' so they do not vary with the request.
            _clsDBAsset.q_belmemex_as_in_sg_tmp(cn, New String(,) {}, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_belmemex_mf_list", level_2_qry_xml, level_2_qry_info)
            _clsDBModel.q_belmemex_mf_list(cn, New String(,) {}, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_belmemex_np_value_list", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_belmemex_np_value_list(cn, New String(,) {}, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_belmemex_groups", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_belmemex_groups(cn, param_array, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_ref_asset_type_options", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_ref_asset_type_options(cn, param_array, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

            getQueryInfoFromXML("q_drive_on_asset", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.q_drive_on_asset(cn, param_array_9, level_2_qry_info, loadedDataSet)
            dsMultiPurposeTemplate.Merge(loadedDataSet)
            loadedDataSet.Clear()

        Catch ex As Exception
            ex.Source = "getAssetTemplate"
            Throw ex
        End Try

        Return dsMultiPurposeTemplate

    End Function


#End Region
#Region "update functions"
    ''' <summary>
    ''' Loads the move_as settings and hands the request rows to move_asset. It returns response,
    ''' which starts as Nothing and holds whatever move_asset leaves in it.
    ''' </summary>
    Protected Function moveAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String) As DataSet
        Dim cn As SqlConnection
        Dim level_2_qry_info(,) As Object = Nothing
        Dim response As DataSet = Nothing
        Try
            cn = General.initializeConnection(connection_string)
            'incoming_params()  as_db_id; as_db_site; asset_UUID; asset_org_site; belmemex_g_site; belmemex_g_group_id; as_type_code

            getQueryInfoFromXML("move_as", level_2_qry_xml, level_2_qry_info)
            _clsDBAsset.move_asset(cn, incoming_params, level_2_qry_info, response)
        Catch ex As Exception
            Throw ex
        End Try
        Return response
    End Function

    ''' <summary>
    ''' Passes the request rows to reorder_asset on a new connection and returns nothing. No query
    ''' settings are read from the XML, so level_2_qry_info is still Nothing when passed.
    ''' </summary>
    Protected Sub reorderAsset(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As Xml.XmlDocument, ByRef row_count As String)
        Dim cn As SqlConnection
        Dim level_2_qry_info(,) As Object = Nothing
        Try
            cn = General.initializeConnection(connection_string)
            'incoming_params()  as_db_id; as_db_site; asset_UUID; asset_org_site; belmemex_g_site; belmemex_g_group_id; as_type_code

            _clsDBAsset.reorder_asset(cn, incoming_params, level_2_qry_info, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region
End Class
End Namespace

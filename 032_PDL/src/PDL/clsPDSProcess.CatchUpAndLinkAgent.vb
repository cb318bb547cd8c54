' Adds missing reference-based rows for one asset, and moves or clears an asset's MTAP ID while
' logging a message about each change. runAssetByAssetCatchUp goes through the version tables of a
' special-case DataSet. For each asset_by_asset row it pairs an interface name with a target table
' and builds a query for the rows the asset lacks. It copies the results into a copy of that
' table's template and inserts them through insertIntoDB. setAssetMTapID unlinks the ID from the
' asset that holds it and then writes it to the requested asset, and ReSetAssetMTapID clears it by
' asset or by ID. When create_message is set, both call createLinkMsg, which fills the message
' templates, encodes the text, transforms the set and inserts it.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports belmemex.util


Namespace PDL
Partial Public Class clsPDSProcess


#Region "special case and catch up"

    ''' <summary>
    ''' Returns True unless an exception is caught while handling a special-case row or inserting
    ''' its rows. Work goes on after a failure, so later rows and versions still run. The version
    ''' bounds are inclusive: import_version 3 and intended_version 5 look for tables version.3,
    ''' version.4 and version.5, and a version with no table is skipped.
    ''' </summary>
    Public Function runAssetByAssetCatchUp(ByVal connection_string As String, ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal special_case_dataset As DataSet, ByVal import_version As Integer, ByVal intended_version As Integer) As Boolean
        Dim run_asset_by_assetCatchUp As Boolean = True
        Dim table_name As String
        ' Collects one template table per target table name across all versions and rows; each
        ' interface later reads its template from here by table name.
        Dim ts_catch_up_template As New DataSet
        Dim return_keys As Object(,)
        Dim update_table As DataTable
        Dim returned_data_set As DataSet
        ' Reads use this connection, but inserts get connection_string and go through
        ' insertIntoDB.
        Dim conn = General.initializeConnection(connection_string)
        For version_index = import_version To intended_version
            table_name = "version." & version_index

            If special_case_dataset.Tables.Contains(table_name) Then
                Dim tmp_dst As DataSet
                Dim tmp_asset_list As New DataSet
                Dim dt_test_setup As DataSet = New DataSet
                Dim dt_nameplate As DataSet = New DataSet
                Dim dr_row As DataRow
                Dim dr_tmp_row As DataRow
                Dim sect_type As Integer
                Dim i As Integer
                Dim sect_test_setup_cond As String
                Dim where_cond_ts_asst_num_data As String
                Dim sql_string As String
                Dim all_catchup As String
                Dim interface_list() As String
                Dim table_list() As String
                Dim ts_id_condition As String
                Dim belmemex_as_type_id As Integer = -1

                ' Each row of the version table has its own Try, so an exception stops only that
                ' row, and the remaining rows still run.
                For j = 0 To special_case_dataset.Tables(table_name).Rows.Count - 1


                    Try
                        Dim row = special_case_dataset.Tables(table_name).Rows(j)
                        ' Rows whose action is anything other than asset_by_asset are passed over
                        ' without effect.
                        If row("action") = "asset_by_asset" Then
                            ' interface and table_name are parallel comma-separated lists:
                            ' interface entry k writes into table entry k, so both need the same
                            ' count. Split does not trim, so a space after a comma becomes part of
                            ' the next name.
                            interface_list = row("interface").ToString.Split(",")
                            table_list = row("table_name").ToString.Split(",")

                            For k = 0 To interface_list.Length - 1
                                ' Loads the template of every listed table before any query runs,
                                ' so each table can be looked up by name in the loop below.
                                _clsDBGlobals.GetTableTemplate(conn, table_list(k), ts_catch_up_template)

                            Next
                            ' Rereads the asset row by UUID, doubling any quote so the value stays
                            ' one SQL literal. Columns of this row later fill template columns
                            ' that the query result lacks.
                            _clsDBGlobals.GetTableData(conn, "asset", tmp_asset_list, 0, "where UUID='" & Replace(asset_UUID, "'", "''") & "'")
                            For Each dr_row In tmp_asset_list.Tables(0).Rows
                                ' Only the two listed type codes take test type 22 and a single
                                ' ts_nc_id filter; every other code takes 12 and five ts_nc_ids.
                                ' The filter begins with " and", so it is appended straight after
                                ' other conditions.
                                If (dr_row("as_type_code") = "509" Or dr_row("as_type_code") = "483") Then
                                    sect_type = 22 ' sub_segment
                                    where_cond_ts_asst_num_data = " and ref_BelmeMex_ts_setup.ts_nc_id='27'"  '' bearing temp
                                Else
                                    sect_type = 12 'SEGMENT
                                    where_cond_ts_asst_num_data = " and (ref_BelmeMex_ts_setup.ts_nc_id='7' or ref_BelmeMex_ts_setup.ts_nc_id='26' or ref_BelmeMex_ts_setup.ts_nc_id='8' or ref_BelmeMex_ts_setup.ts_nc_id='12' or ref_BelmeMex_ts_setup.ts_nc_id='21') " '' all_segment_np but '3' (speed)
                                End If

                                Dim dt_section_type As DataSet = New DataSet
                                sect_test_setup_cond = " "
                                ' Reset for each asset row and compared below, so the nameplate
                                ' query is built only when the type id differs from the last one
                                ' seen for this row.
                                Dim tmp_as_ss_id As Integer = -1

                                ' Gives one row per section mapped to the asset's type. Because of
                                ' the left joins, a type with no mapping still yields one row,
                                ' with an empty section id.
                                sql_string = " select ref_BelmeMex_as_sect_type.belmemex_as_sect_id,ref_BelmeMex_as_sect_type.belmemex_as_type_id " &
                                              " from asset " &
                                               " left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.as_type_code= asset.as_type_code " &
                                               " left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id " &
                                                " where UUID='" + Replace(dr_row("UUID").ToString, "'", "''") + "'"
                                _clsDBGlobals.RunSelectQuery(conn, sql_string, "sect_type", dt_section_type)
                                For i = 0 To interface_list.Length - 1
                                    sect_test_setup_cond = " "
                                    ' Each interface works on a fresh copy of its target template,
                                    ' so the rows built below carry exactly that table's columns.
                                    Dim tmp_tbl As DataTable = (CType(ts_catch_up_template.Tables(table_list(i)), DataTable))
                                    tmp_dst = General.copyTableToNewDataset(tmp_tbl, "NewDataSet")


                                    Select Case interface_list(i)

                                        Case "ts_asset_num_data_catch_up_012"
                                            Dim i1 As Integer
                                            For i1 = 0 To dt_section_type.Tables(0).Rows.Count - 1
                                                ' Section IDs are joined with OR only between
                                                ' entries. Sections 4 and 5 give
                                                ' "belmemex_as_sect_id=4 or belmemex_as_sect_id=5".
                                                sect_test_setup_cond &= " ref_BelmeMex_ts_setup.belmemex_as_sect_id=" & dt_section_type.Tables(0).Rows(i1)("belmemex_as_sect_id") & " "
                                                If (i1 < dt_section_type.Tables(0).Rows.Count - 1) Then
                                                    sect_test_setup_cond += " or "
                                                End If
                                            Next
                                            ' Picks test setups of the section's test type or type
                                            ' 13, within the asset's sections and the ts_nc_id
                                            ' filter, whose ts_id is not yet in ts_asset_num_data
                                            ' for this asset. data_value comes from the asset's
                                            ' existing type 13 value with the same ts_nc_id, or
                                            ' '1' when there is none. Since distinct covers both
                                            ' columns, one ts_id can still come back with several
                                            ' values.
                                            sql_string = "select distinct(ref_BelmeMex_ts_setup.ts_id),isnull(temp.data_value,'1') as data_value " +
                                                        "from ref_BelmeMex_ts_setup " +
                                                        "left join(select data_value,ts_nc_id from ts_asset_num_data join ref_BelmeMex_ts_setup on ref_BelmeMex_ts_setup.ts_id=ts_asset_num_data.ts_id where asset_UUID='" + Replace(dr_row("UUID").ToString, "'", "''") + "' " + where_cond_ts_asst_num_data + "and test_type_id='13') as temp on temp.ts_nc_id=ref_BelmeMex_ts_setup.ts_nc_id " +
                                                        "where (ref_BelmeMex_ts_setup.test_type_id='" & sect_type & "' or ref_BelmeMex_ts_setup.test_type_id='13') and ref_BelmeMex_ts_setup.ts_id " +
                                                        "not in (select ts_id from ts_asset_num_data where asset_UUID='" + Replace(dr_row("UUID").ToString, "'", "''") + "') and ( " + sect_test_setup_cond + " ) " + where_cond_ts_asst_num_data

                                        Case "meas_location_catch_up_012"
                                            Dim i1 As Integer
                                            For i1 = 0 To dt_section_type.Tables(0).Rows.Count - 1
                                                sect_test_setup_cond &= " ref_BelmeMex_test_mloc.belmemex_as_sect_id=" & dt_section_type.Tables(0).Rows(i1)("belmemex_as_sect_id") & " "
                                                If (i1 < dt_section_type.Tables(0).Rows.Count - 1) Then
                                                    sect_test_setup_cond += " or "
                                                End If
                                            Next
                                            ' Selects reference measurement locations for the
                                            ' asset's sections and test type whose id is not yet
                                            ' stored as lc_belmemex_mloc_id on a meas_location of
                                            ' this asset. The constant column marks each row as
                                            ' belonging to an asset.
                                            sql_string = "select *,'" & "A" & "' as 'segment_or_asset' " & "from ref_BelmeMex_test_mloc left join ref_belmemex_meas_loc on ref_BelmeMex_test_mloc.belmemex_mloc_id=ref_belmemex_meas_loc.belmemex_mloc_id where (" + sect_test_setup_cond + ") " &
                                            "and test_type_id='" & sect_type & "' and ref_BelmeMex_test_mloc.belmemex_mloc_id " &
                                            "not in ( select lc_belmemex_mloc_id as belmemex_mloc_id from meas_location where asset_UUID='" + Replace(dr_row("UUID").ToString, "'", "''") + "')"

                                        Case "nameplate_speed_catch_up_012"

                                            ' Only the first section row is read, since every row
                                            ' comes from the same asset type through the join.
                                            If tmp_as_ss_id <> dt_section_type.Tables(0).Rows(0)("belmemex_as_type_id") Then
                                                tmp_as_ss_id = dt_section_type.Tables(0).Rows(0)("belmemex_as_type_id")

                                                ' Finds nameplate numeric properties of the asset
                                                ' type whose an_type_code the asset does not yet
                                                ' have in asset_num_data.
                                                sql_string = "select * from ref_BelmeMex_asset_NP_num_props where belmemex_as_type_id=" & dt_section_type.Tables(0).Rows(0)("belmemex_as_type_id") &
                      " and an_type_code not in " &
                        "(select an_type_code from asset_num_data where asset_UUID='" & Replace(dr_row("UUID").ToString, "'", "''") & "')"
                                                _clsDBGlobals.RunSelectQuery(conn, sql_string, "sect_type", dt_test_setup)
                                                ' Only when a property is missing does the data
                                                ' query become the asset's own an_type_code 123 row,
                                                ' with extra literal columns. The renames below swap
                                                ' those columns in, so the copied row is stored
                                                ' under type code 16 with the literal site and id.
                                                If dt_test_setup.Tables(0).Rows.Count > 0 Then
                                                    sql_string = "select *,'000003F0066FD34F' as 'an_db_site_temp', '0' as 'an_db_id_temp', '16' as 'an_type_code_nps' " +
                                                         " from asset_num_data where asset_UUID='" + Replace(dr_row("UUID").ToString, "'", "''") + "' and an_type_code='123'"

                                                End If
                                            End If

                                        Case Else


                                    End Select

                                    ' The result is read through Tables(0) of dt_test_setup, which
                                    ' both the dedup and the copy loop below use.
                                    _clsDBGlobals.RunSelectQuery(conn, sql_string, "sect_type", dt_test_setup)
                                    Dim dt_update As DataTable = dt_test_setup.Tables(0)
                                    Select Case interface_list(i)
                                        Case "ts_asset_num_data_catch_up_012"
                                            Dim ts_id_deletes As ArrayList
                                            ts_id_deletes = New ArrayList
                                            ' If the dedup throws, the exception is ignored and
                                            ' the table keeps whatever rows remain, which are
                                            ' still inserted.
                                            Try
                                                Dim ts_id_row() As DataRow
                                                Dim ts_id_index As Integer = 0
                                                For ts_id_index = 0 To dt_test_setup.Tables(0).Rows.Count - 1
                                                    ' Every row of a ts_id group is marked except the
                                                    ' last row Select returns for that ts_id, so one
                                                    ' row per ts_id is kept wherever the rows sit. For
                                                    ' example, ts_ids 5,5,5,7 mark indexes 0 and 1 and
                                                    ' keep rows 2 and 3.
                                                    ts_id_row = dt_test_setup.Tables(0).Select("ts_id=" & dt_test_setup.Tables(0).Rows(ts_id_index)("ts_id"))

                                                    If ts_id_row.Length > 1 AndAlso ts_id_row(ts_id_row.Length - 1) IsNot dt_test_setup.Tables(0).Rows(ts_id_index) Then
                                                        ts_id_deletes.Add(ts_id_index)
                                                    End If
                                                Next
                                                If (ts_id_deletes.Count > 0) Then
                                                    ' Removal runs from the highest marked index down,
                                                    ' so each RemoveAt leaves the indexes still waiting
                                                    ' to be removed unshifted.
                                                    For ts_id_index = ts_id_deletes.Count - 1 To 0 Step -1
                                                        dt_test_setup.Tables(0).Rows.RemoveAt(ts_id_deletes(ts_id_index))

                                                    Next
                                                End If
                                            Catch ex As Exception

                                            End Try
                                    End Select


                                    ' Only the nameplate query produces an_type_code_nps. Each
                                    ' real column is dropped and its literal twin takes the name,
                                    ' so the template copy below reads the new values. For
                                    ' example, an_type_code 123 becomes 16.
                                    If (dt_update.Columns.Contains("an_type_code_nps")) Then
                                        If (dt_update.Columns.Contains("an_type_code")) Then
                                            dt_update.Columns.Remove("an_type_code")
                                            dt_update.Columns("an_type_code_nps").ColumnName = "an_type_code"
                                        End If
                                        If (dt_update.Columns.Contains("an_db_site_temp")) Then
                                            dt_update.Columns.Remove("an_db_site")
                                            dt_update.Columns("an_db_site_temp").ColumnName = "an_db_site"
                                        End If
                                        If (dt_update.Columns.Contains("an_db_id_temp")) Then
                                            dt_update.Columns.Remove("an_db_id")
                                            dt_update.Columns("an_db_id_temp").ColumnName = "an_db_id"
                                        End If


                                    End If

                                    ' Each template column gets, in order: a new GUID for uuid,
                                    ' the same-named result column, the same-named asset column,
                                    ' or one of the mappings below. A column matching none of
                                    ' these keeps the new row's default.
                                    For i1 = 0 To dt_update.Rows.Count - 1
                                        dr_tmp_row = tmp_dst.Tables(0).NewRow
                                        For j1 = 0 To tmp_dst.Tables(0).Columns.Count - 1
                                            Dim column_name As String = tmp_dst.Tables(0).Columns(j1).ColumnName
                                            If (column_name.ToLower = "uuid") Then
                                                dr_tmp_row("uuid") = Guid.NewGuid.ToString
                                            Else
                                                If (dt_update.Columns.Contains(column_name)) Then
                                                    dr_tmp_row(column_name) = dt_update.Rows(i1)(column_name)
                                                Else
                                                    ' user_tag_ident is never taken from the asset, so a
                                                    ' measurement location gets its own name from
                                                    ' belmemex_ml_name instead of the asset tag.
                                                    If tmp_asset_list.Tables(0).Columns.Contains(column_name) And column_name.ToLower <> "user_tag_ident" Then
                                                        dr_tmp_row(column_name) = dr_row(column_name)


                                                    Else
                                                        Select Case column_name
                                                            Case "meas_loc_site"
                                                                ' The site for a new measurement location comes from
                                                                ' the caller's asset_org_site, not from the asset
                                                                ' row.
                                                                dr_tmp_row(column_name) = asset_org_site
                                                            Case "segment_or_asset"
                                                                dr_tmp_row(column_name) = "A"
                                                            Case "user_tag_ident"
                                                                dr_tmp_row(column_name) = dt_update.Rows(i1)("belmemex_ml_name")
                                                            ' Template columns with the lc_ prefix take the
                                                            ' matching reference ids from the query result.
                                                            Case "lc_belmemex_mloc_id"
                                                                dr_tmp_row(column_name) = dt_update.Rows(i1)("belmemex_mloc_id")

                                                            Case "lc_belmemex_as_sect_id"
                                                                dr_tmp_row(column_name) = dt_update.Rows(i1)("belmemex_as_sect_id")
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        Next

                                        tmp_dst.Tables(0).Rows.Add(dr_tmp_row)
                                    Next


                                    If (tmp_dst.Tables(0).Rows.Count > 0) Then


                                        ' asset_UUID is always set to the argument, overriding any
                                        ' value copied from the result or the asset row.
                                        For Each dr_update As DataRow In tmp_dst.Tables(0).Rows
                                            If (tmp_dst.Tables(0).Columns.Contains("asset_UUID")) Then
                                                dr_update("asset_UUID") = asset_UUID
                                            End If
                                        Next
                                        ' Every row in the copy was just added, so this takes them
                                        ' all; the check below covers a Nothing result.
                                        returned_data_set = tmp_dst.GetChanges(DataRowState.Added)

                                        Try
                                            If returned_data_set IsNot Nothing Then
                                                ' The set is named insert_ plus the lower-cased
                                                ' table name before being handed to insertIntoDB.
                                                returned_data_set.DataSetName = "insert_" & tmp_dst.Tables(0).TableName.ToLower


                                                insertIntoDB(connection_string, returned_data_set, "", "", "1")
                                            End If

                                            ' Once a failure sets the flag to False, it stays
                                            ' False for the rest of the run.
                                        Catch ex As Exception
                                            ' An insert failure marks the run as failed but does
                                            ' not stop the remaining interfaces.
                                            run_asset_by_assetCatchUp = False
                                        End Try

                                    End If
                                    ' Empties the template copy once its rows are inserted; the
                                    ' next interface makes its own copy anyway.
                                    tmp_dst.Tables(0).Clear()

                                Next

                            Next
                        End If
                    Catch ex As Exception

                        run_asset_by_assetCatchUp = False

                    End Try

                Next
            End If
        Next
        Return run_asset_by_assetCatchUp
    End Function
    ''' <summary>
    ''' Hands the whole catch-up to runAssetNPAndTestSetupCatchupCase with an empty last argument.
    ''' If that call throws, the exception is dropped and the function's implicit result stays
    ''' False.
    ''' </summary>
    Public Function runImportAssetCatchUp(ByVal connection_string As String, ByVal asset_org_site As String, ByVal asset_UUID As String) As Boolean
        Dim run_import_assetCatchUp As Boolean = True
        Dim conn = General.initializeConnection(connection_string)
        Try
            runImportAssetCatchUp = _clsDBImportCatchUpProcess.runAssetNPAndTestSetupCatchupCase(conn, asset_org_site, asset_UUID, "")


        Catch ex As Exception

        End Try
        Return runImportAssetCatchUp
    End Function


#End Region
#Region "link agent"

    ''' <summary>
    ''' Returns True whenever no exception occurs, even when the target asset is not found. Returns
    ''' False on any exception, though writes made before it may already be saved. With an empty
    ''' mtap_id, nothing is unlinked and the target asset's lc_mtap_id is set to the empty string.
    ''' </summary>
    Friend Function setAssetMTapID(ByVal connection_string As String,
                                   ByVal asset_org_site As String,
                                   ByVal asset_UUID As String,
                                   ByVal mtap_id As String,
                                   ByVal mtap_last_updated As String,
                                   ByVal create_message As Boolean,
                                   ByVal org_agent_site As String,
                                   ByVal org_agent_uuid As String,
                                   ByVal level_2_qry_xml As Xml.XmlDocument) As Boolean
        Dim conn As SqlConnection
        Dim return_value As Boolean
        Dim return_keys(,) As Object = Nothing
        Dim returned_data_set As New DataSet
        Dim rec_count As Integer
        Dim now_time As Date = Now.ToUniversalTime
        Dim gmt_time As String = ""
        Dim link_agent As Boolean = True
        Try

            ' An empty mtap_last_updated means the current UTC time in the standard format; any
            ' other value is used as given. The same stamp is written to both the unlinked asset
            ' and the linked one.
            If mtap_last_updated = "" Then
                gmt_time = General.convertTestDateTimeStandardFormat(now_time.ToString, 0)
            Else
                gmt_time = mtap_last_updated
            End If

            return_value = False
            conn = General.initializeConnection(connection_string)

            If mtap_id <> "" Then
                Dim qry_param(0, 2) As String
                Dim dst_asset_list As New DataSet
                qry_param(0, 0) = "MTAP_ID"
                qry_param(0, 1) = mtap_id
                ' Each parameter row holds a name, a value and a third entry that goes to the
                ' query unchanged.
                qry_param(0, 2) = 3
                ' Reads the definition of the named query from level_2_qry_xml into return_keys,
                ' which the asset query then uses.
                General.getQueryInfoFromXML("q_belmemex_asset_list_by_mtap_id", level_2_qry_xml, return_keys)
                _clsDBAsset.q_belmemex_asset_list_by_mtap_id(conn, qry_param, return_keys, dst_asset_list)

                If dst_asset_list.Tables(0).Rows.Count > 0 Then

                    'link asset
                    'unlink old asset;

                    If link_agent Then
                        dst_asset_list.DataSetName = "update_mtap_id"
                        dst_asset_list.Tables(0).TableName = "asset"
                        ' Only the first asset returned is unlinked; if several assets hold this
                        ' ID, the others keep it.
                        dst_asset_list.Tables(0).Rows(0)("lc_mtap_id") = 0
                        dst_asset_list.Tables(0).Rows(0)("lc_gmt_mtap_id_last_updated") = gmt_time


                        ' gmt_last_updated is only moved forward, so a row already stamped later
                        ' keeps its own stamp.
                        If dst_asset_list.Tables(0).Rows(0)("gmt_last_updated") < gmt_time Then
                            dst_asset_list.Tables(0).Rows(0)("gmt_last_updated") = gmt_time
                        End If

                        editDB(connection_string, dst_asset_list)
                        If create_message Then

                            Dim message_title As String
                            Dim message_value As String
                            message_value = "MTAP ID  (" & mtap_id & ") unlinked from asset (" & dst_asset_list.Tables(0).Rows(0)("user_tag_ident") & ")"
                            message_title = "Unlinked MTAP ID (" & mtap_id & ")"
                            ' The unlink message goes to the asset that lost the ID, using that
                            ' row's site and asset_UUID rather than the target's.
                            createLinkMsg(connection_string, level_2_qry_xml, org_agent_site, org_agent_uuid, dst_asset_list.Tables(0).Rows(0)("asset_org_site"), dst_asset_list.Tables(0).Rows(0)("asset_UUID").ToString, message_title, message_value)
                        End If
                    End If
                Else
                    'mtap does not link to an asset
                End If
            End If
            Dim user_tag_ident As String
            ' rec_count comes back from GetTableData; zero means the target UUID matched no asset,
            ' and nothing is linked.
            _clsDBGlobals.GetTableData(conn, "asset", returned_data_set, rec_count, "where UUID='" & Replace(asset_UUID, "'", "''") & "'")
            If rec_count > 0 Then


                If link_agent Then
                    returned_data_set.DataSetName = "update_mtap_id"
                    returned_data_set.Tables(0).Rows(0)("lc_mtap_id") = mtap_id

                    returned_data_set.Tables(0).Rows(0)("lc_gmt_mtap_id_last_updated") = gmt_time

                    ' Unlike the unlink step above, gmt_last_updated is overwritten here without
                    ' comparing it to the current value.
                    returned_data_set.Tables(0).Rows(0)("gmt_last_updated") = gmt_time

                    editDB(connection_string, returned_data_set)
                    If create_message Then
                        Dim message_title As String
                        Dim message_value As String
                        message_value = "MTAP ID  (" & mtap_id & ") linked to asset (" & returned_data_set.Tables(0).Rows(0)("user_tag_ident") & ") successfully."
                        message_title = "Linked MTAP ID (" & mtap_id & ")"
                        createLinkMsg(connection_string, level_2_qry_xml, org_agent_site, org_agent_uuid, asset_org_site, asset_UUID, message_title, message_value)
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' When mtap_id keeps its "-1" default, assets are matched by asset_UUID; otherwise they are
    ''' matched by lc_mtap_id. For example, mtap_id "-1" with asset_UUID X clears only asset X,
    ''' while mtap_id "M" clears every asset holding M. All matched rows are saved in a single
    ''' editDB call. Returns True without exception, even when nothing matched.
    ''' </summary>
    Friend Function ReSetAssetMTapID(ByVal connection_string As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByVal create_message As Boolean, Optional ByVal org_agent_site As String = "-1", Optional ByVal org_agent_uuid As String = "-1", Optional ByVal asset_org_site As String = "-1", Optional ByVal asset_UUID As String = "-1", Optional ByVal mtap_id As String = "-1") As Boolean
        Dim conn As SqlConnection
        Dim return_value As Boolean
        Dim returned_data_set As New DataSet
        Dim rec_count As Integer
        Dim now_time As Date = Now.ToUniversalTime
        Dim gmt_time As String = ""
        Dim where_condition As String = ""

        Try
            gmt_time = General.convertTestDateTimeStandardFormat(now_time.ToString, 0)

            return_value = False
            conn = General.initializeConnection(connection_string)
            If (mtap_id = "-1") Then
                where_condition = "where UUID='" & Replace(asset_UUID, "'", "''") & "'"
            Else
                where_condition = "where lc_mtap_id='" & Replace(mtap_id, "'", "''") & "'"
            End If
            _clsDBGlobals.GetTableData(conn, "asset", returned_data_set, rec_count, where_condition)
            If rec_count > 0 Then
                returned_data_set.DataSetName = "update_mtap_id"
                For j = 0 To returned_data_set.Tables(0).Rows.Count - 1
                    ' The old ID is kept before it is overwritten, so the message names the ID
                    ' that was removed.
                    Dim old_mtap_id As String = returned_data_set.Tables(0).Rows(j)("lc_mtap_id")
                    returned_data_set.Tables(0).Rows(j)("lc_mtap_id") = 0
                    returned_data_set.Tables(0).Rows(j)("lc_gmt_mtap_id_last_updated") = gmt_time
                    returned_data_set.Tables(0).Rows(j)("gmt_last_updated") = gmt_time
                    If create_message Then

                        Dim message_title As String
                        Dim message_value As String
                        message_value = "MTAP ID  (" & old_mtap_id & ") unlinked from asset (" & returned_data_set.Tables(0).Rows(j)("user_tag_ident") & ")"
                        message_title = "Unlinked MTAP ID (" & old_mtap_id & ")"
                        ' Messages are created row by row before editDB saves the cleared rows.
                        ' createLinkMsg catches its own exceptions, so a failed message does not
                        ' stop the reset.
                        createLinkMsg(connection_string, level_2_qry_xml, org_agent_site, org_agent_uuid, returned_data_set.Tables(0).Rows(j)("asset_org_site"), returned_data_set.Tables(0).Rows(j)("UUID").ToString, message_title, message_value)


                    End If
                Next

                ' All cleared rows go to the database in a single editDB call, after the loop.
                editDB(connection_string, returned_data_set)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Builds one message row in q_belmemex_msg_tmp and one asset-message row in
    ''' q_belmemex_asset_msg_tmp on the template set from getMsgTemplate. It encodes the text and
    ''' transforms the set with the createAssetMsg definition, then stamps audit columns and inserts
    ''' the result. All exceptions are caught and dropped, so a failed message never fails the link
    ''' or unlink that called it.
    ''' </summary>
    Private Sub createLinkMsg(ByVal connection_string As String, ByVal level_2_qry_xml As Xml.XmlDocument, ByVal org_agent_site As String, ByVal agent_uuid As String, ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal message_title As String, ByVal message_value As String)


        Dim returned_data_set As New DataSet
        Dim msg_templ_dr As DataRow
        Dim bt(2) As Byte

        Dim now_time As DateTime
        Dim gmt_db_time As String
        ' The class and type ids are both sent as query parameters to select the template, and
        ' both are written into the new message row.
        Dim msg_class_id As String = "1" 'Asset trans
        Dim msg_type_id As String = "1" 'add
        Dim transaction_type As String = ""
        Dim qry_param(1, 2) As String
        Dim return_keys(,) As Object
        Dim update_data As DataSet
        Try

            qry_param(0, 0) = "msg_class_id"
            qry_param(0, 1) = msg_class_id
            qry_param(0, 2) = 3

            qry_param(1, 0) = "msg_type_id"
            qry_param(1, 1) = msg_type_id
            qry_param(1, 2) = 3

            now_time = DateTime.Now
            now_time = now_time.ToUniversalTime

            ' The "s" format gives a sortable yyyy-MM-ddTHH:mm:ss text with no zone suffix; the
            ' value is already UTC.
            gmt_db_time = now_time.ToString("s")


            returned_data_set = getMsgTemplate(connection_string, qry_param, level_2_qry_xml, transaction_type)

            msg_templ_dr = returned_data_set.Tables("q_belmemex_msg_tmp").NewRow

            msg_templ_dr("msg_class_id") = msg_class_id
            msg_templ_dr("msg_type_id") = msg_type_id 'asset_creation
            msg_templ_dr("org_agent_site") = org_agent_site
            msg_templ_dr("agent_uuid") = agent_uuid

            msg_templ_dr("title") = message_title
            msg_templ_dr("gmt_created") = gmt_db_time
            msg_templ_dr("lc_ispending") = "0"
            msg_templ_dr("data_value") = message_value


            returned_data_set.Tables("q_belmemex_msg_tmp").Rows.Add(msg_templ_dr)
            Dim enc_str As String
            ' bt only provides the Byte array type, so the new column holds raw bytes next to the
            ' string column it will replace.
            returned_data_set.Tables("q_belmemex_msg_tmp").Columns.Add("data_value_tmp", bt.GetType())
            ' This walks Tables(0) but writes the column added to q_belmemex_msg_tmp, so that table
            ' must come first in the template set. Each value gets the fixed prefix and becomes
            ' UTF-16 bytes, two per character. A 40-character message plus the 9-character prefix
            ' gives 98 bytes before the Base64 step.
            For Each dr As DataRow In returned_data_set.Tables(0).Rows
                enc_str = "@<('.'<)@" & dr("data_value").ToString
                dr("data_value_tmp") = New System.Text.UnicodeEncoding().GetBytes(enc_str)
            Next
            returned_data_set.Tables("q_belmemex_msg_tmp").Columns.Remove("data_value")
            ' Removing the text column and renaming the byte column lets later steps keep
            ' addressing data_value by its usual name.
            returned_data_set.Tables("q_belmemex_msg_tmp").Columns("data_value_tmp").ColumnName = "data_value"
            General.convertBinarytoBase64(returned_data_set, "data_value")

            '********************************************************************************************************************************

            msg_templ_dr = returned_data_set.Tables("q_belmemex_asset_msg_tmp").NewRow
            msg_templ_dr("asset_org_site") = asset_org_site
            msg_templ_dr("asset_UUID") = asset_UUID
            ' The fixed status code and the pending flag of 0 link the message to the asset given
            ' by asset_org_site and asset_UUID.
            msg_templ_dr("rstat_type_code") = 1
            msg_templ_dr("lc_ispending") = 0
            returned_data_set.Tables("q_belmemex_asset_msg_tmp").Rows.Add(msg_templ_dr)

            ' Both new rows are marked as unchanged before the set is passed to the transform.
            returned_data_set.AcceptChanges()
            Dim transform_data_set As DataSet = General.getTransformDefinitionDataset("createAssetMsg", transformDefLocation())
            returned_data_set = General.transformUsingDataDefinition(returned_data_set, transform_data_set)


            For Each data_table As DataTable In returned_data_set.Tables
                ' Only tables that have all three audit columns are stamped. They get this
                ' message's time, the asset's site as last_upd_db_site, and 1 as last_upd_db_id.
                If data_table.Columns.Contains("gmt_last_updated") And data_table.Columns.Contains("last_upd_db_site") And data_table.Columns.Contains("last_upd_db_id") Then
                    For Each dr As DataRow In data_table.Rows
                        dr("gmt_last_updated") = gmt_db_time
                        dr("last_upd_db_site") = asset_org_site
                        dr("last_upd_db_id") = 1

                    Next

                End If
            Next
            ' The transformed set goes through convertBooleanToInt before it is inserted.
            General.convertBooleanToInt(returned_data_set)


            update_data = Nothing
            ' When the insert returns keys, they are wrapped in a DataSet named keys.
            return_keys = insertIntoDB(connection_string, returned_data_set, "", "", "1")
            If return_keys IsNot Nothing Then
                update_data = General.createDataSetFromArray(return_keys, "keys")
            End If


        Catch ex As Exception

        End Try


    End Sub


End Class
End Namespace

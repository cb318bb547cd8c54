' Builds DataSets for agents, assets, watch lists, test locations, EAC/EAM/SCM structures and
' channel test setups, and also reads OAuth settings, checks a Windows agent password and updates
' asset health and test temperature rows. Most readers share one pattern. They open a
' SqlConnection with General.initializeConnection, then call General.getQueryInfoFromXML with a
' query name to fill queries_array from the level-2 query XML, then pass it to a _clsDB* method
' that fills a DataSet, and finally merge that result into the returned DataSet. A Finally closes
' the connection. Writes go through editDB or insertIntoDB, and the DataSetName tells them which
' operation to perform. Option Strict Off permits the implicit conversions used below, such as
' arithmetic on string UUIDs and concatenation of Object cells.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml
Imports belmemex.util
Imports System.IO
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Linq
Imports System.Math
Imports System.Collections.Generic

Namespace PDL
Partial Public Class clsPDSProcess

    ''' <summary>
    ''' Every ByRef output is reset first, with the version set to 2, so a failed call leaves empty
    ''' strings and version 2 rather than the caller's old values. The first row's data_value is
    ''' decrypted in place, parsed as XML, and the first row of its oauth_settings table supplies
    ''' the values. It returns True only when that table exists, has a row and every required column
    ''' reads without error. A failure partway keeps the outputs already assigned and returns False.
    ''' </summary>
    Private Function loadOAthSettingsFromDBInfo(ByVal db_info_dataset As DataSet, ByRef return_mcegold_client_id As String, ByRef return_mcegold_client_url As String, ByRef return_mcegold_redirect_url As String, ByRef return_mcegold_scopes As String, ByRef return_mcegold_tenant_id As String, ByRef return_mcegold_endpoint As String, ByRef return_oath_version As Integer) As Boolean
        Dim rtn As Boolean = False
        Try
            Dim belmemex_db_info_dataset As New DataSet
            Dim oauth_settings_row As DataRow
            return_mcegold_client_id = ""
            return_mcegold_client_url = ""
            return_mcegold_redirect_url = ""
            return_mcegold_scopes = ""
            return_mcegold_tenant_id = ""
            return_mcegold_endpoint = ""
            return_oath_version = 2
            ' An empty table name makes decryptDataColumn work on Tables(0), replacing data_value
            ' with its decoded text. That decoded text is what the next line parses.
            decryptDataColumn(db_info_dataset, "data_value", "")
            ' With no rows, or a DBNull data_value (for example one that failed to decode),
            ' Rows(0) or CStr throws and the method returns False. ReadXml infers the table names
            ' from the XML element names.
            belmemex_db_info_dataset.ReadXml(New System.IO.StringReader(CStr(db_info_dataset.Tables(0).Rows(0)("data_value"))))
            If (belmemex_db_info_dataset.Tables.Contains("oauth_settings")) Then
                If (belmemex_db_info_dataset.Tables("oauth_settings").Rows.Count > 0) Then
                    oauth_settings_row = belmemex_db_info_dataset.Tables("oauth_settings").Rows(0)
                    return_mcegold_client_id = oauth_settings_row("mcegold_client_id").ToString
                    return_mcegold_redirect_url = oauth_settings_row("mcegold_redirect_url").ToString()
                    return_mcegold_scopes = oauth_settings_row("mcegold_scopes").ToString()
                    return_mcegold_tenant_id = oauth_settings_row("mcegold_tenant_id").ToString()
                    return_mcegold_endpoint = oauth_settings_row("mcegold_endpoint").ToString()
                    ' An empty or non-numeric mcegold_oauth_version makes CInt throw, so the
                    ' result is False even though the string outputs above were already filled.
                    return_oath_version = CInt(oauth_settings_row("mcegold_oauth_version").ToString())

                    ' mcegold_client_url is optional. When the column is absent, the output stays
                    ' the empty string set at the start.
                    If belmemex_db_info_dataset.Tables("oauth_settings").Columns.Contains("mcegold_client_url") Then
                        return_mcegold_client_url = oauth_settings_row("mcegold_client_url").ToString()
                    End If

                    oauth_settings_row = Nothing
                    rtn = True
                End If
            End If

        Catch ex As Exception
            rtn = False
        End Try
        Return rtn

    End Function

    ''' <summary>
    ''' Parses data_value_xml and takes the first windows_user_info row. It derives two integers
    ''' from agent_uuid and passes them, with the password and two stored index values, to
    ''' intetgratedHash.verifypassword. It returns False when the table or row is missing, when
    ''' agent_uuid is not numeric, or when anything throws.
    ''' </summary>
    Private Function validateWindowsAgentPassword(ByVal new_password As String, ByVal agent_uuid As String, ByVal data_value_xml As String) As Boolean
        Dim rtn As Boolean = False
        Try
            Dim values_ds As New DataSet

            values_ds.ReadXml(New System.IO.StringReader(data_value_xml))
            If values_ds.Tables.Contains("windows_user_info") Then
                If values_ds.Tables("windows_user_info").Rows.Count > 0 Then
                    Dim num_mod As Integer
                    Dim num_divison As Integer
                    Dim num_second_multiple As Integer
                    ' agent_uuid is a String; under Option Strict Off it is converted to a number
                    ' for Mod. For example, "123456" gives 56 here. A non-numeric UUID throws and
                    ' ends in False.
                    num_mod = agent_uuid Mod 100
                    ' The quotient is fractional and is rounded on assignment to Integer. For
                    ' "123456": 123456 Mod 10000 = 3456, 3456 / 100 = 34.56, and the stored value
                    ' is 35.
                    num_divison = ((agent_uuid Mod 10000) / 100)
                    ' For "123456": 123456 Mod 3000 = 456, because 41 × 3000 = 123000.
                    num_second_multiple = agent_uuid Mod 3000


                    ' The variable names do not match the columns. index_h holds column index_s
                    ' and index_p holds column index_h, so verifypassword receives the index_h
                    ' column value before the index_s column value.
                    Dim index_h As String = values_ds.Tables("windows_user_info").Rows(0)("index_s").ToString()
                    Dim index_p As String = values_ds.Tables("windows_user_info").Rows(0)("index_h").ToString()
                    rtn = Global.belmemex.util.intetgratedHash.verifypassword(new_password, index_p, index_h, num_second_multiple, num_divison)
                End If
            End If
        Catch ex As Exception
            rtn = False
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Each non-empty cell, whether Base64 text or an existing Byte() array, is turned into text
    ''' through General.getEncodedXMLFile and written to a temporary "&lt;column&gt;_temp" column.
    ''' The original column is then dropped and the temporary one takes its name, so the column ends
    ''' up with the default String type. Cells that are null, empty, invalid or rejected by
    ''' getEncodedXMLFile stay DBNull in the new column, so their old value is lost. If the column
    ''' is missing, nothing changes.
    ''' </summary>
    Private Sub decryptDataColumn(ByRef incoming_dataset As DataSet, ByVal column_name As String, Optional ByVal table_name As String = "")
        'Function converts a Base64 encoded text back into a byte() array.
        Dim ByteConverter As New ASCIIEncoding
        Dim byte_data() As Byte
        ' If a column with this "_temp" name already exists, it is reused and its values are
        ' overwritten row by row.
        Dim incrypted_column_name As String = column_name & "_temp"
        Dim table_to_process As New DataTable
        Dim file_contents As String

        Try
            If General.isValidDataset(incoming_dataset) Then
                ' An empty or unknown table name both fall back to Tables(0).
                If table_name = "" Then
                    table_to_process = incoming_dataset.Tables(0)
                Else
                    If incoming_dataset.Tables.Contains(table_name) Then
                        table_to_process = incoming_dataset.Tables(table_name)
                    Else
                        table_to_process = incoming_dataset.Tables(0)
                    End If
                End If
                If table_to_process.Columns.Contains(column_name) Then
                    If Not table_to_process.Columns.Contains(incrypted_column_name) Then
                        table_to_process.Columns.Add(incrypted_column_name)
                    End If
                    ' file_contents is shared across rows. It is only written into a row when
                    ' getEncodedXMLFile reports success.
                    file_contents = ""
                    For Each dt_row As DataRow In table_to_process.Rows
                        If Not dt_row(column_name) Is System.DBNull.Value Then
                            If dt_row(column_name).ToString.Length > 0 Then

                                Try
                                    ' TypeName gives "Byte()" for byte arrays, which are used as
                                    ' they are. Anything else is treated as Base64 text, and
                                    ' invalid text throws a FormatException that the inner Catch
                                    ' absorbs, so the loop moves on to the next row.
                                    If (Not TypeName(dt_row(column_name)) = "Byte()") Then
                                        byte_data = System.Convert.FromBase64String(dt_row(column_name).ToString)
                                    Else
                                        byte_data = dt_row(column_name)
                                    End If

                                    If byte_data.Length > 0 Then
                                        If (General.getEncodedXMLFile(byte_data, file_contents)) Then
                                            dt_row(incrypted_column_name) = file_contents
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next
                    ' Removing the original column and renaming the temporary one keeps the column
                    ' name callers expect, such as data_value.
                    table_to_process.Columns.Remove(column_name)
                    table_to_process.Columns.Item(incrypted_column_name).ColumnName = column_name
                    ' AcceptChanges applies to every table in the DataSet, not only the processed
                    ' one, and it clears all pending row states.
                    incoming_dataset.AcceptChanges()
                End If
            End If
        Catch ex As Exception
            Call Debug.DisplayError(ex, "Error pdo 18234")
        End Try
    End Sub

    ''' <summary>
    ''' Selects BelmeMex_test_event_num_data rows matching the asset, test type, measurement
    ''' location and gmt_event range. When any row matches, only the first row gets new_value and a
    ''' fresh UTC timestamp, then editDB saves it. It returns True whether or not a row matched, and
    ''' False only when an exception occurs.
    ''' </summary>
    Friend Function setSTDTestTemperature(ByVal connection_string As String, ByVal new_value As String, ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal test_type_id As String, ByVal belmemex_mloc_id As String, ByVal min_gmt_event As String, ByVal max_gmt_event As String, ByVal level_2_qry_xml As XmlDocument) As Boolean
        Dim con As SqlConnection
        Dim rtn As Boolean
        Dim dsData As New DataSet
        Dim rowCount As Integer
        Dim current_time_gmt As DateTime = Now.ToUniversalTime
        Dim value_gmt_string As String = ""
        Dim strFinalWhereClause As String = ""
        Dim min_event As String = min_gmt_event
        Dim max_event As String
        Try

            value_gmt_string = General.convertTestDateTimeStandardFormat(CStr(current_time_gmt), 0)
            ' An empty max_gmt_event collapses the range to a single instant, so the filter
            ' becomes min_gmt_event <= gmt_event <= min_gmt_event.
            If max_gmt_event <> "" Then
                max_event = max_gmt_event
            Else
                max_event = min_event
            End If

            ' Each value is placed inside a quoted SQL literal with its single quotes doubled, so
            ' a'b becomes 'a''b'.
            strFinalWhereClause = "where asset_org_site='" & Replace(asset_org_site, "'", "''") & "' and asset_UUID='" & Replace(asset_UUID, "'", "''") & "' and test_type_id='" & Replace(test_type_id, "'", "''") & "' and belmemex_mloc_id='" & Replace(belmemex_mloc_id, "'", "''") & "' and gmt_event>='" & Replace(min_gmt_event, "'", "''") & "' and gmt_event <='" & Replace(max_event, "'", "''") & "'"
            rtn = False
            con = General.initializeConnection(connection_string) 'Create and open the connection.
            _clsDBGlobals.GetTableData(con, "BelmeMex_test_event_num_data", dsData, rowCount, strFinalWhereClause)

            If rowCount > 0 Then
                dsData.DataSetName = "update_belmemex_test_event_num_data"
                dsData.Tables(0).Rows(0)("data_value") = new_value
                dsData.Tables(0).Rows(0)("gmt_last_updated") = value_gmt_string
                ' The DataSetName set above is what identifies this dataset as an update of test
                ' event numeric data when it reaches editDB.
                editDB(connection_string, dsData)
            End If 'If the row exists update it.
            rtn = True
        Catch ex As Exception
            rtn = False
        Finally
            ' con is declared without New, so it is Nothing when initializeConnection throws. The
            ' check avoids calling Close on Nothing.
            If con IsNot Nothing Then con.Close()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Runs the watch-list asset query and reports its row count through row_count as a string. The
    ''' Return value is evaluated before Finally runs, so setting asset_ds to Nothing there does not
    ''' affect the DataSet the caller receives. Exceptions are rethrown with Source set to this
    ''' method's name.
    ''' </summary>
    Friend Function getAssetsListByWatchList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String, Optional ByVal asset_list_dataset As DataSet = Nothing) As DataSet
        Dim asset_ds As New DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing

        Try
            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("query_as_by_watch_list", level_2_qry_xml, queries_array)
            row_count = CStr(_clsDBAsset.query_as_by_watch_list(con, incoming_params, queries_array, asset_list_dataset, asset_ds))
            Return asset_ds
        Catch ex As Exception
            ex.Source = "getAssetsListByWatchList"
            Throw ex
        Finally
            ' con starts as a New SqlConnection, so Close is valid even when initializeConnection
            ' fails before replacing it.
            con.Close()
            con = Nothing
            asset_ds = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Collects the agent's site list and group list by running two queries into one temporary
    ''' DataSet and merging each result into the returned DataSet. row_count is never set. Errors
    ''' are wrapped in a new exception whose Source is "PDS::getAgentAssignedSitesAndGroups".
    ''' </summary>
    Public Function getAgentAssignedSitesAndGroups(ByVal connection_string As String, ByVal incoming_params As Object(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim group_site_temp_ds As New DataSet
        Dim group_site_ds As New DataSet
        Dim queries_array As Object(,) = Nothing

        Dim con As New SqlConnection
        Try
            con = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_agent_on_site_list", level_2_qry_xml, queries_array)
            _clsDBAgent.q_belmemex_agent_on_site_list(con, incoming_params, queries_array, group_site_temp_ds)
            group_site_ds.Merge(group_site_temp_ds)
            ' Clear removes the rows but keeps the tables. Without it, the second merge would copy
            ' the site rows again.
            group_site_temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_agent_on_group", level_2_qry_xml, queries_array)
            _clsDBAgent.q_belmemex_agent_on_group(con, incoming_params, queries_array, group_site_temp_ds)
            group_site_ds.Merge(group_site_temp_ds)
            group_site_temp_ds.Clear()

            Return group_site_ds


        Catch ex As Exception
            Dim new_ex As New Exception("Error getting getAgentAssignedSitesAndGroups", ex)
            new_ex.Source = "PDS::getAgentAssignedSitesAndGroups"
            Throw new_ex
        Finally
            con.Close()
        End Try

    End Function


    ''' <summary>
    ''' Loads the asset by UUID, sets its health level and change timestamps on the first row, and
    ''' saves it through editDB. When update_asse_health_table is set, it also inserts a new
    ''' asset_health record that points at the matching health level type. It returns True when no
    ''' exception occurs, including when no asset row was found. Exceptions propagate to the caller.
    ''' </summary>
    Friend Function editAssetHealthLevel(ByVal connection_string As String, ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal health_level_id As Integer, ByVal agent_site As String, ByVal agent_uuid As String, ByVal site_code As String, ByVal update_asse_health_table As Boolean, ByVal level_2_qry_xml As XmlDocument) As Boolean
        Dim con As SqlConnection
        Dim rtn As Boolean = False
        Dim dsData As New DataSet
        Dim rowCount As Integer
        Dim current_time_gmt As DateTime = Now.ToUniversalTime
        Dim value_gmt_string As String = ""
        ' The parameter arrays used here are n×3: a name, a value and a third element. This one
        ' holds one row for asset_UUID.
        Dim incoming_params As String(,) = New String(0, 2) {}
        Dim queries_array As Object(,) = Nothing

        incoming_params(0, 0) = "asset_UUID"
        incoming_params(0, 1) = asset_UUID
        incoming_params(0, 2) = CStr(200)
        Try
            value_gmt_string = General.convertTestDateTimeStandardFormat(CStr(current_time_gmt), 0)
            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("query_as", level_2_qry_xml, queries_array)
            rowCount = _clsDBAsset.query_as(con, incoming_params, queries_array, dsData)

            ' The rename happens whether or not a row was found; query_as (level2_qrys.xml) already gives the
            ' asset's UUID under both names, so there the second one is dropped.
            If dsData.Tables(0).Columns.Contains("asset_UUID") Then
                If dsData.Tables(0).Columns.Contains("UUID") Then dsData.Tables(0).Columns.Remove("asset_UUID") Else dsData.Tables(0).Columns("asset_UUID").ColumnName = "UUID"
            End If

            ' rowCount is the value returned by query_as. With zero, nothing is written.
            If rowCount > 0 Then
                dsData.DataSetName = "update_asset"
                dsData.Tables(0).Rows(0)("lc_health_level_id") = health_level_id
                dsData.Tables(0).Rows(0)("lc_gmt_last_health_level_chg") = value_gmt_string
                dsData.Tables(0).Rows(0)("gmt_last_updated") = value_gmt_string
                ' The asset update is saved before the asset_health insert is attempted. A failure
                ' afterwards, such as a missing health level row, leaves the asset change in place
                ' without the matching asset_health record.
                editDB(connection_string, dsData) 'Save the data.
                If update_asse_health_table Then
                    Dim health_level_dataset As New DataSet
                    Dim asset_health_dataset As New DataSet
                    Dim incoming_lookup_params As String(,) = New String(0, 2) {}
                    Dim health_lev_queries_array As Object(,) = Nothing

                    incoming_lookup_params(0, 0) = "health_lev_type_code"
                    ' The health level is looked up by its type code, which is health_level_id
                    ' converted to text.
                    incoming_lookup_params(0, 1) = CStr(health_level_id)
                    incoming_lookup_params(0, 2) = CStr(3)
                    General.getQueryInfoFromXML("q_belmemex_health_level_type", level_2_qry_xml, health_lev_queries_array)
                    _clsDBAsset.q_belmemex_health_level_type(con, incoming_lookup_params, health_lev_queries_array, health_level_dataset)
                    ' "where 1=2" matches no rows but returns the asset_health column schema, so
                    ' NewRow below has every column. It also overwrites rowCount, which is not
                    ' read again.
                    _clsDBGlobals.GetTableData(con, "asset_health", asset_health_dataset, rowCount, "where 1=2")
                    asset_health_dataset.Tables(0).Rows.Add(asset_health_dataset.Tables(0).NewRow)
                    asset_health_dataset.Tables(0).Rows(0)("asset_UUID") = asset_UUID
                    asset_health_dataset.Tables(0).Rows(0)("gmt_assessment") = value_gmt_string
                    asset_health_dataset.Tables(0).Rows(0)("gmt_created") = value_gmt_string
                    asset_health_dataset.Tables(0).Rows(0)("by_agent_site") = agent_site
                    asset_health_dataset.Tables(0).Rows(0)("by_agent_uuid") = agent_uuid
                    ' If the health level lookup returned no row, Rows(0) throws here and the
                    ' exception propagates without the insert.
                    asset_health_dataset.Tables(0).Rows(0)("health_level_UUID") = health_level_dataset.Tables(0).Rows(0)("UUID").ToString()
                    asset_health_dataset.Tables(0).Rows(0)("gmt_last_updated") = value_gmt_string
                    asset_health_dataset.Tables(0).Rows(0)("last_upd_db_site") = site_code
                    asset_health_dataset.Tables(0).Rows(0)("last_upd_db_id") = "0"
                    asset_health_dataset.Tables(0).Rows(0)("rstat_type_code") = "1"
                    asset_health_dataset.Tables(0).Rows(0)("lc_isPending") = "0"
                    asset_health_dataset.DataSetName = "insert_asset_health"
                    insertIntoDB(connection_string, asset_health_dataset, "", "", "1")
                End If 'If they want the asset_health table updated.
            End If 'If the row exists update it.
            rtn = True
        Catch ex As Exception
            Throw ex
        Finally
            If con IsNot Nothing Then con.Close()
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Fills a DataSet named getTestLocationItemsList from the test-location-items-by-filters
    ''' query. row_count is not set.
    ''' </summary>
    Friend Function getTestLocationItemsList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsData As New DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing

        Try
            dsData.DataSetName = "getTestLocationItemsList"
            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("q_belmemex_test_loc_items_by_test_location_filters", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_test_loc_items_by_test_location_filters(con, incoming_params, queries_array, dsData)
            Return dsData

        Catch ex As Exception
            Throw ex
        Finally
            con.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs one EAC task queue query on its own connection and returns the filled DataSet. The
    ''' connection is closed in Finally after the return value is taken.
    ''' </summary>
    Public Function getEACTaskQueueList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsData As New DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing

        Try
            dsData.DataSetName = "getEACTaskQueueList"
            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("q_belmemex_eac_task_queue_list", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_eac_task_queue(con, incoming_params, queries_array, dsData)
            ' row_count is left as the caller passed it. The query text is looked up as
            ' q_belmemex_eac_task_queue_list and run through q_belmemex_eac_task_queue.
            Return dsData
        Catch ex As Exception
            Throw ex
        Finally
            con.Close()
        End Try
    End Function

    ''' <summary>
    ''' Assembles EAM and SCM data for an EAC from five queries, each merged into dsData. Every call
    ''' except the third gets a fixed table name.
    ''' </summary>
    Public Function getEAMAndSCMOnEACList(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsData As New DataSet
        Dim temp_ds As New DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing

        Try
            dsData.DataSetName = "getEAMAndSCMList"
            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("q_belmemex_eam_list", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_eam_on_eac_list(con, incoming_params, queries_array, dsData)
            ' DataSet.Merge matches tables by name, so each result gets its own name before the
            ' next merge. The same query method is called again next, and renaming keeps its two
            ' results apart.
            dsData.Tables(0).TableName = "q_belmemex_eam"

            General.getQueryInfoFromXML("q_belmemex_eam_on_eac_list", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_eam_on_eac_list(con, incoming_params, queries_array, temp_ds)
            temp_ds.Tables(0).TableName = "q_belmemex_eam_on_eac"
            dsData.Merge(temp_ds)

            ' A fresh DataSet is used instead of Clear, so Tables(0) is always the table just
            ' filled rather than one left over from an earlier result.
            temp_ds = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_scm_on_eac(con, incoming_params, queries_array, temp_ds)
            ' The q_belmemex_scm result is merged under whatever table name the query method gives
            ' it, without a rename.
            dsData.Merge(temp_ds)

            temp_ds = New DataSet
            General.getQueryInfoFromXML("q_belmemex_scm_on_eam_with_scm_link_occurrence", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_scm_on_eac(con, incoming_params, queries_array, temp_ds)
            ' This uses the same method as the previous call with a different query definition.
            ' The rename keeps its rows separate from the previous SCM table.
            temp_ds.Tables(0).TableName = "q_belmemex_scm_on_eam"
            dsData.Merge(temp_ds)

            temp_ds = New DataSet
            General.getQueryInfoFromXML("q_belmemex_eac_eam_on_segment", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_eac_eam_on_segment(con, incoming_params, queries_array, temp_ds)
            temp_ds.Tables(0).TableName = "q_belmemex_eac_eam_on_segment"
            dsData.Merge(temp_ds)

            Return dsData
        Catch ex As Exception
            Throw ex
        Finally
            con.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs the SCM-on-EAM query, which uses the link-occurrence query definition, and returns its
    ''' row count through row_count.
    ''' </summary>
    Public Function getSCMOnEAM(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsData As New DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing

        Try
            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("q_belmemex_scm_on_eam_with_scm_link_occurrence", level_2_qry_xml, queries_array)
            row_count = CStr(_clsDBEACQrys.q_belmemex_scm_on_eac(con, incoming_params, queries_array, dsData))
            Return dsData
        Catch ex As Exception
            Throw ex
        Finally
            con.Close()
        End Try
    End Function

    ''' <summary>
    ''' Every query fills the same temp_ds, which is what gets returned. row_count is overwritten by
    ''' each counted call. The nested test-location call does not set it, so its final value is the
    ''' count from the channel numeric data query.
    ''' </summary>
    Public Function getChannelTestSetupDatasetByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsData As New DataSet
        Dim temp_ds As New DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing


        Try
            con = General.initializeConnection(connection_string)

            General.getQueryInfoFromXML("q_belmemex_eam_on_site", level_2_qry_xml, queries_array)
            row_count = CStr(_clsDBEACQrys.q_belmemex_eam_on_site(con, incoming_params, queries_array, temp_ds))

            General.getQueryInfoFromXML("q_belmemex_ts_list_values", level_2_qry_xml, queries_array)
            ' New String(-1, -1) {} is a parameter array with zero rows, so the list-values query
            ' runs with no parameters.
            row_count = CStr(_clsDBTest.q_belmemex_ts_list_values(con, New String(-1, -1) {}, queries_array, temp_ds))

            General.getQueryInfoFromXML("q_belmemex_ts_channel_num_data_by_channel", level_2_qry_xml, queries_array)
            row_count = CStr(_clsDBTest.q_belmemex_ts_channel_num_data_by_channel(con, incoming_params, queries_array, temp_ds))

            ' The nested call opens its own connection from connection_string. Only its tables and
            ' rows are merged in, not its DataSetName.
            temp_ds.Merge(getTestLocationDatasetByChannel(connection_string, incoming_params, level_2_qry_xml, row_count))

            General.getQueryInfoFromXML("q_belmemex_channel_messages", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_messages(con, incoming_params, queries_array, temp_ds)

            ' The name is set only after all merges, so it is the final label on the returned
            ' DataSet.
            temp_ds.DataSetName = "Test Setup"


            Return temp_ds

        Catch ex As Exception
            ' The Source set here is getChannelTestSetupDatasetBySegment, so errors from this
            ' method appear under that name.
            ex.Source = "getChannelTestSetupDatasetBySegment"
            Throw ex
        Finally
            con.Close()
        End Try

    End Function

    ''' <summary>
    ''' Three test-location queries fill dsTestLoc directly, and it is returned as "Test Locations".
    ''' row_count is left as the caller passed it.
    ''' </summary>
    Public Function getTestLocationDatasetByChannel(ByVal connection_string As String, ByVal incoming_params As String(,), ByRef level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim con As New SqlConnection
        Dim queries_array As Object(,) = Nothing
        Dim dsTestLoc As New DataSet
        Dim temp_ds As New DataSet


        Try
            con = General.initializeConnection(connection_string)

            'Merge all the test locations together.
            'Can be multiple test locations in a channel.
            General.getQueryInfoFromXML("q_belmemex_ts_channel_test_location_by_channel_id", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_ts_channel_test_location_by_channel_id(con, incoming_params, queries_array, dsTestLoc)
            General.getQueryInfoFromXML("q_belmemex_channel_test_location", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_channel_test_location(con, incoming_params, queries_array, dsTestLoc)

            General.getQueryInfoFromXML("q_belmemex_test_locations_by_channel_id", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_test_locations_by_channel_id(con, incoming_params, queries_array, dsTestLoc)
            dsTestLoc.DataSetName = "Test Locations"
            Return dsTestLoc
        Catch ex As Exception
            ex.Source = "getTestLocationDatasetByChannel"
            Throw ex
        Finally
            con.Close()
        End Try

    End Function


    ''' <summary>
    ''' Builds a channel template DataSet. Channel, channel item, SCM and segment queries run with a
    ''' structure_only parameter. Asset-type defaults are fetched with parameter sets derived by
    ''' changeParams from the named keys. Items for the collected test locations, a
    ''' calculation-factor lookup and the channel message template are then added. The Catch is
    ''' empty, so on any exception the caller receives whatever had been merged up to that point.
    ''' </summary>
    Protected Function getChannelTSAndSCMTemplate(ByVal connection_string As String, ByVal incoming_params As String(,), ByVal level_2_qry_xml As XmlDocument, ByRef row_count As String) As DataSet
        Dim dsData As New BelmemexDataset
        Dim temp_ds As New BelmemexDataset
        Dim queries_array As Object(,) = Nothing
        Dim con As New SqlConnection

        Try
            ' This parameter set names gmt_last_updated with empty value and third element. It is
            ' used only for the reference physical type and default measurement location queries.
            Dim element_params(0, 2) As String
            element_params(0, 0) = "gmt_last_updated"
            element_params(0, 1) = ""
            element_params(0, 2) = ""

            ' This is the parameter set passed to the structure_only queries and to
            ' getChannelMsgTemplate.
            Dim element_params_structure_only_params(0, 2) As String
            element_params_structure_only_params(0, 0) = "structure_only"
            element_params_structure_only_params(0, 1) = "1"
            element_params_structure_only_params(0, 2) = "1"

            Dim incoming_params_belmemex As String(,) = changeParams(incoming_params, New String() {"belmemex_as_type_id"})
            Dim incoming_params_belmemex_plus_template_params As String(,) = changeParams(incoming_params, New String() {"belmemex_as_type_id", "multi_mode", "eam_uuid", "has_drive"})

            con = General.initializeConnection(connection_string)
            General.getQueryInfoFromXML("q_belmemex_channel", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            ' temp_ds is reused for every query. Clearing it after each merge stops earlier rows
            ' from being merged again, while the table schemas remain.
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_num_data", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_num_data(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()


            General.getQueryInfoFromXML("q_belmemex_channel_items", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_items(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_ts_channel_num_data", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_ts_channel_num_data(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_scm_on_channel", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_scm_on_channel(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_on_segment", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_on_segment(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            'now lets get some of the other items (this is a template)
            General.getQueryInfoFromXML("q_belmemex_ts_channel_test_location_by_channel_id", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_ts_channel_test_location_by_channel_id(con, element_params_structure_only_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_tech_summary_by_asset_type", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_channel_tech_summary_by_asset_type(con, incoming_params_belmemex, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_ts_data_by_belmemex_global", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_channel_ts_num_data_by_belmemex_global(con, incoming_params_belmemex, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_items_by_belmemex_global", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_items_by_belmemex_global(con, incoming_params_belmemex_plus_template_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_scm_asset_config_defaults", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_scm_asset_config_defaults(con, incoming_params_belmemex_plus_template_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_num_data_by_belmemex_global", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_num_data_by_belmemex_global(con, incoming_params_belmemex_plus_template_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_test_location_no_images", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_test_locations_by_belmemex_asset_type(con, incoming_params_belmemex, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_ref_scm_physical_type", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_ref_scm_physical_type(con, element_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            General.getQueryInfoFromXML("q_belmemex_channel_default_measurement_locations", level_2_qry_xml, queries_array)
            _clsDBEACQrys.q_belmemex_channel_default_measurement_locations(con, element_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            Dim test_loc_ids_string As String = ""
            Dim test_loc_params As String(,)
            ' This builds a comma-separated list from the test_loc_id values in the table filled
            ' by the test locations by asset type query method. For ids 4, 7 and 9 the list is
            ' "4,7,9", because a comma is added only before the last index. With no rows, the list
            ' is empty.
            For i As Integer = 0 To dsData.Tables("q_belmemex_test_locations_by_belmemex_asset_type").Rows.Count - 1
                test_loc_ids_string &= dsData.Tables("q_belmemex_test_locations_by_belmemex_asset_type").Rows(i).Item("test_loc_id")
                If i < dsData.Tables("q_belmemex_test_locations_by_belmemex_asset_type").Rows.Count - 1 Then
                    test_loc_ids_string &= ","
                End If
            Next


            ' New String(1, 1) is a 2×2 array, so these two parameters carry only a name and a
            ' value, with no third element.
            test_loc_params = New String(1, 1) {}
            test_loc_params(0, 0) = "test_loc_id_list"
            test_loc_params(0, 1) = test_loc_ids_string

            test_loc_params(1, 0) = "test_loc_type_id"
            ' test_loc_type_id is passed as "0" together with the collected id list.
            test_loc_params(1, 1) = "0"
            General.getQueryInfoFromXML("q_belmemex_test_loc_items_by_location", level_2_qry_xml, queries_array)
            _clsDBTest.q_belmemex_test_loc_items_by_location(con, test_loc_params, queries_array, temp_ds)
            dsData.Merge(temp_ds)
            temp_ds.Clear()

            'Look up table, get everything if there are columns added.
            General.getQueryInfoFromXML("q_belmemex_ref_scm_default_calc_factor", level_2_qry_xml, queries_array)
            ' An empty 0×0 parameter array is passed to this lookup.
            _clsDBEACQrys.q_belmemex_ref_scm_default_calc_factor(con, New String(-1, -1) {}, queries_array, temp_ds)
            dsData.Merge(temp_ds)

            ' getChannelMsgTemplate opens its own connection and receives the structure-only
            ' parameters.
            dsData.Merge(getChannelMsgTemplate(connection_string, element_params_structure_only_params, level_2_qry_xml, row_count))

            ' The lookup's rows are cleared only after both merges. dsData keeps its own copies.
            temp_ds.Clear()

        Catch ex As Exception
        Finally
            con.Close()
        End Try

        ' This is reached after normal completion and after a swallowed exception alike, and
        ' returns the BelmemexDataset typed as DataSet.
        Return dsData


    End Function


End Class


End Namespace

' Brings one asset's records up to date with the reference tables and moves its drive data from
' old sections to equivalent new ones. The public entry reads the asset's type id, the tech
' classes and the sections of that type, then calls the catch-up steps in a fixed order. Most
' steps read reference rows, leave out what the asset already has and insert the rest; the last
' two rewrite alert/alarm XML and copy test events to the new sections before deleting the
' originals. All steps share the caller's connection, which the entry closes at the end, and the
' run timestamp in _GMTUpdatedStr. Each step logs and rethrows, so one failure stops the sequence,
' while generic helpers at the end build parameterised inserts, updates and deletes from
' DataTables using the server's column types and primary keys.
Imports PDL.clsDBGlobals
Imports System.Data.SqlClient
Imports System.Environment
Imports System.Text
Imports System.IO
Namespace PDL
''' <summary>
''' Each call of the public entry resets _GMTUpdatedStr, so every row inserted during one run
''' carries the same gmt_last_updated value, and a later run on the same instance gets a new one.
''' </summary>
Public Class clsDBImportCatchupProcess
    Private _clsDBGlobals As New clsDBGlobals
    ''' <summary>
    ''' Holds the timestamp from GetNowGMT, written between quotes into gmt_last_updated of every
    ''' row the catch-up steps insert; it stays empty until the entry point sets it.
    ''' </summary>
    Private _GMTUpdatedStr As String = ""
    ''' <summary>
    ''' Written as last_upd_db_site on every inserted row, next to the fixed last_upd_db_id 0,
    ''' rstat_type_code 1 and lc_IsPending 0.
    ''' </summary>
    Private _BELMEMEX_SITE As String = "000003F0066FD34F"
    ''' <summary>
    ''' Runs the catch-up for one asset on a connection the caller has already opened and returns
    ''' True unless a step throws. On a throw the remaining steps are skipped and False is returned.
    ''' The connection is closed on every path, so a caller must reopen it before another run.
    ''' </summary>
    Public Function runAssetNPAndTestSetupCatchupCase(ByRef sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByRef log_string As String = "") As Boolean
        Dim selected_asset_dataset As New DataSet
        Dim sections_dataset As New DataSet
        Dim tech_class_dataset As New DataSet
        Dim currentrow As DataRow
        Dim sql_query As String = ""
        Dim operation_status As Boolean = True
        Dim str_insert_statements As New List(Of String)
        Dim belmemex_as_type_id As String = ""
        Try
            _GMTUpdatedStr = GetNowGMT()
            getAssetInfo(sql_connection, asset_uuid, selected_asset_dataset)
            ' Reads the type id from the first asset row; if the UUID matches no asset, Rows(0)
            ' throws and the run ends with False. A NULL type id from the left join becomes an
            ' empty string here.
            belmemex_as_type_id = selected_asset_dataset.Tables(0).Rows(0)("belmemex_as_type_id").ToString
            ' The tech classes and section rows are loaded once and handed to the steps below that
            ' need them; the meas location, test location and probe steps all read
            ' belmemex_as_sect_id from the section rows.
            getTechClasses(sql_connection, tech_class_dataset)
            getAssetSections(sql_connection, belmemex_as_type_id, sections_dataset)
            ' Only a log that is already non-empty receives progress and error lines here; an
            ' empty log_string gets no line from this method.
            If log_string <> "" Then
                log_string &= "RUNNING Asset NP and Test Setup Catchup" & NewLine
            End If
            ' The loop runs the full sequence once per asset row with the same arguments; the
            ' values of currentrow are not read.
            For Each currentrow In selected_asset_dataset.Tables(0).Rows
                'Catchup Opertaions
                'Correctly run for all type of assets
                operation_status = True

                ' The order matters. driveMeasLocationCatchupOnAsset adds new-section measurement
                ' points before measLocationCatchupOnAsset, whose NOT IN on lc_belmemex_mloc_id
                ' then skips them. copyAndDeleteAssetDriveTests runs last because
                ' getMeasLocationEquivalent only returns pairs whose new-section meas_location row
                ' already exists.
                npNumCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, belmemex_as_type_id, log_string)
                ' DoEvents lets the Windows Forms message loop handle pending events between long
                ' synchronous database steps, keeping a calling form responsive; it is repeated
                ' throughout this class for the same reason.
                Application.DoEvents()

                npChrCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, belmemex_as_type_id, log_string)
                Application.DoEvents()

                driveMeasLocationCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, belmemex_as_type_id, sections_dataset, log_string)
                Application.DoEvents()

                measLocationCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, belmemex_as_type_id, sections_dataset, log_string)
                Application.DoEvents()

                'Correctly run for all types of assets
                tsTestLocationCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, sections_dataset, log_string)
                Application.DoEvents()

                probeCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, tech_class_dataset, sections_dataset, log_string)
                Application.DoEvents()

                tsNumCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, belmemex_as_type_id, log_string)
                Application.DoEvents()

                'Correctly run for all types of assets
                pretestNotesCatchupOnAsset(sql_connection, asset_org_site, asset_uuid, belmemex_as_type_id, log_string)
                Application.DoEvents()

                ' The string type id is converted implicitly to the Integer parameter, so a
                ' non-numeric value throws at this call.
                updateAssetDriveAlertAlarm(sql_connection, asset_uuid, belmemex_as_type_id, log_string)
                Application.DoEvents()

                copyAndDeleteAssetDriveTests(sql_connection, asset_uuid, log_string)
                Application.DoEvents()
            Next
        Catch ex As Exception
            ' A failing step has already appended its own message, which makes the log non-empty,
            ' so this ERROR line follows it.
            If log_string <> "" Then
                log_string &= "  ERROR - " & ex.Message & NewLine
            End If
            operation_status = False
        Finally
            ' Close runs on success and on failure, including after a step has rethrown.
            sql_connection.Close()
        End Try
        Return operation_status
    End Function
    ''' <summary>
    ''' Adds meas_location rows in the new section that mirror the asset's meas locations in each
    ''' old section of its type. For each old/new section pair, reference meas locs of the new
    ''' section are matched with those the asset already uses in the old section on ml and eu site,
    ''' id and type code, and one row is inserted per match.
    ''' </summary>
    Private Sub driveMeasLocationCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_type_id As String, ByVal sections_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim equivalent_dataset As New DataSet
        Dim sql_query As String = ""
        Dim sql_command As String = ""
        Dim return_stat As Boolean = True
        ' Values follow this column order; the fixed values near the end are last_upd_db_id 0,
        ' rstat_type_code 1 and lc_IsPending 0, then the asset UUID parameter and a new row GUID.
        Dim sql_insertion_start As String = "insert into meas_location(meas_loc_site,ml_db_site, ml_db_id, ml_type_code, segment_or_asset, asset_org_site, user_tag_ident,lc_belmemex_mloc_id,lc_belmemex_as_sect_id,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("
        Dim belmemex_asset_section_id() As String
        Dim belmemex_asset_equivalent_section_id() As String
        Dim m As Integer
        Try
            ' belmemex_as_type_id is a string, so it is converted to a number for each Case. The
            ' two arrays are parallel by index. For example, type 2 maps old section 2 to 30 and 3
            ' to 33. Any other type does nothing.
            Select Case belmemex_as_type_id
                Case 1
                    belmemex_asset_section_id = {"1"}
                    belmemex_asset_equivalent_section_id = {"29"}
                Case 2
                    belmemex_asset_section_id = {"2", "3"}
                    belmemex_asset_equivalent_section_id = {"30", "33"}
                Case 4
                    belmemex_asset_section_id = {"4", "5"}
                    belmemex_asset_equivalent_section_id = {"31", "34"}
                Case 6
                    belmemex_asset_section_id = {"19"}
                    belmemex_asset_equivalent_section_id = {"36"}
                Case 8
                    belmemex_asset_section_id = {"21"}
                    belmemex_asset_equivalent_section_id = {"35"}
                ' For other types the arrays stay unassigned and the insert loop is skipped, so
                ' the method returns without touching the database.
                Case Else
                    return_stat = False
            End Select
            If return_stat Then
                ' m walks both arrays together, so old section m is always paired with equivalent
                ' section m.
                For m = 0 To belmemex_asset_section_id.Length - 1
                    Application.DoEvents()
                    ' The inner select lists reference rows whose ids the asset already uses in
                    ' old section m. The right join pairs each with reference rows of equivalent
                    ' section m that share all six ml and eu keys; old rows with no partner come
                    ' back with empty left-side columns. DISTINCT drops repeated partners, and
                    ' rows are ordered by ml_type_code.
                    sql_query = "select distinct ref_BelmeMex_meas_loc.* from ref_BelmeMex_meas_loc right join ( select ref_BelmeMex_meas_loc.*  from ref_BelmeMex_meas_loc where belmemex_mloc_id in ( select lc_belmemex_mloc_id from meas_location where lc_belmemex_as_sect_id='" & belmemex_asset_section_id(m) & "' and asset_uuid=@asset_uuid ) ) old on  ref_BelmeMex_meas_loc.ml_db_site=old.ml_db_site and ref_BelmeMex_meas_loc.ml_db_id=old.ml_db_id and ref_BelmeMex_meas_loc.ml_type_code=old.ml_type_code and ref_BelmeMex_meas_loc.eu_db_site=old.eu_db_site and ref_BelmeMex_meas_loc.eu_db_id=old.eu_db_id and ref_BelmeMex_meas_loc.eu_type_code=old.eu_type_code and ref_BelmeMex_meas_loc.belmemex_as_sect_id='" & belmemex_asset_equivalent_section_id(m) & "'order by ref_BelmeMex_meas_loc.ml_type_code asc"
                    equivalent_dataset = New DataSet
                    fillQry(sql_connection, sql_query, equivalent_dataset, "ref_BelmeMex_meas_loc", textParameter("@asset_uuid", asset_uuid))
                    For Each currentrow As DataRow In equivalent_dataset.Tables(0).Rows
                        Application.DoEvents()
                        ' A blank belmemex_mloc_id marks an unmatched row from the right join.
                        If currentrow("belmemex_mloc_id").ToString.Trim.Length > 0 Then
                            ' meas_loc_site and asset_org_site both take the asset_org_site
                            ' parameter, segment_or_asset is 'A' and user_tag_ident comes from the
                            ' reference belmemex_ml_name. The section written is the partner's, so
                            ' for type 2 a match found for old section 3 is stored with section
                            ' 33.
                            sql_command = sql_insertion_start & "@asset_org_site,'" & currentrow("ml_db_site").ToString & "'," & currentrow("ml_db_id").ToString & "," & currentrow("ml_type_code").ToString & ",'A',@asset_org_site,@user_tag_ident," & currentrow("belmemex_mloc_id").ToString & "," & currentrow("belmemex_as_sect_id").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                            execNonQry(sql_connection, sql_command, textParameter("@asset_org_site", asset_org_site), textParameter("@user_tag_ident", currentrow("belmemex_ml_name").ToString), textParameter("@asset_uuid", asset_uuid))
                        End If
                        Application.DoEvents()
                    Next
                    Application.DoEvents()
                Next
                Application.DoEvents()
            End If
            Application.DoEvents()
        Catch ex As Exception
            ' The message is appended even to an empty log, so the entry point then finds the log
            ' non-empty and adds its ERROR line as well.
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Only asset types 1, 2 and 4 have alert/alarm mappings; other types return without a query.
    ''' The aa_asset table name matters because UpdateDatatable uses the DataTable's name to look up
    ''' columns and primary keys.
    ''' </summary>
    Private Sub updateAssetDriveAlertAlarm(sql_connection As SqlConnection, ByVal asset_uuid As String, ByVal belmemex_as_type_id As Integer, Optional ByRef log_string As String = "")
        Dim asset_dataset As New DataSet
        Try
            If belmemex_as_type_id = 1 Or belmemex_as_type_id = 2 Or belmemex_as_type_id = 4 Then
                fillQry(sql_connection, "select * from aa_asset where asset_uuid=@asset_uuid", asset_dataset, "aa_asset", textParameter("@asset_uuid", asset_uuid))
                Application.DoEvents()
                updateAlertAlarm(sql_connection, asset_dataset, belmemex_as_type_id, log_string)
            End If
        Catch ex As Exception
            log_string &= "updateAssetDriveAlertAlarm - " & ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites each aa_asset row's data_value, an ASCII-encoded XML DataSet. For every old
    ''' measurement id in the old section, each matching XML row is cloned with the new section and
    ''' the id at the same index of the equivalent array; the original rows stay, so the XML then
    ''' holds both. For type 2, a row with mloc 1948 and section 2 gains a copy with mloc 3664 and
    ''' section 30.
    ''' </summary>
    Private Sub updateAlertAlarm(sql_connection As SqlConnection, ByVal alert_alarm_dataset As DataSet, ByVal belmemex_as_type_id As Integer, Optional ByRef log_string As String = "")
        Dim old_asset_section_id As Integer
        Dim new_asset_section_id As Integer
        Dim belmemex_as_type_mloc_id, equivalent_as_type_mloc_id As String()
        Try
            If belmemex_as_type_id = 1 Or belmemex_as_type_id = 2 Or belmemex_as_type_id = 4 Then
                If alert_alarm_dataset.Tables(0).Rows.Count > 0 Then
                    ' data_value holds bytes, so the new XML strings are gathered in this text
                    ' column and swapped in only after every row is done.
                    alert_alarm_dataset.Tables(0).Columns.Add("data_value_temp")
                    For Each currentrow As DataRow In alert_alarm_dataset.Tables(0).Rows
                        ' The arrays depend only on the type id, so each row gets the same pair of
                        ' six-element arrays, index i of one matching index i of the other.
                        Select Case belmemex_as_type_id
                            Case 1
                                '   lt, Condenser, Cooling air Inlet,Cooling air outlet,ka,tup
                                old_asset_section_id = 1
                                belmemex_as_type_mloc_id = {"1760", "1763", "1766", "1840", "1843", "1849"}
                                new_asset_section_id = 29
                                equivalent_as_type_mloc_id = {"3485", "3488", "3491", "3564", "3567", "3573"}
                            Case 2
                                old_asset_section_id = 2
                                belmemex_as_type_mloc_id = {"1945", "1948", "1954", "1865", "1868", "1871"}
                                new_asset_section_id = 30
                                equivalent_as_type_mloc_id = {"3661", "3664", "3667", "3741", "3744", "3750"}
                            Case 4
                                old_asset_section_id = 4
                                belmemex_as_type_mloc_id = {"1362", "1363", "1364", "1374", "1375", "1376"}
                                new_asset_section_id = 31
                                equivalent_as_type_mloc_id = {"3986", "3987", "3988", "3998", "3999", "4000"}
                        End Select
                        Dim ascii_encoding As New ASCIIEncoding
                        ' ASCII decoding turns any byte above 127 into a question mark.
                        Dim str_value As String = ascii_encoding.GetString(currentrow("data_value"))
                        Dim temp_dataset As New DataSet
                        ' ReadXml infers the schema from the text, so columns come back as strings
                        ' and Tables(0) is the first table in the XML.
                        temp_dataset.ReadXml(New StringReader(str_value))

                        For i As Integer = 0 To belmemex_as_type_mloc_id.Length - 1
                            Application.DoEvents()
                            ' Select returns an array snapshot, so rows added below don't join
                            ' this iteration and are not cloned again.
                            Dim equivalent_meas_location_array = temp_dataset.Tables(0).Select("belmemex_mloc_id='" & belmemex_as_type_mloc_id(i) & "' and belmemex_as_sect_id='" & old_asset_section_id & "'")
                            For Each drvRow As DataRow In equivalent_meas_location_array
                                Dim new_drive_row As DataRow = temp_dataset.Tables(0).NewRow
                                Application.DoEvents()
                                For Each drvCol As DataColumn In temp_dataset.Tables(0).Columns
                                    Application.DoEvents()
                                    If drvCol.ColumnName = "belmemex_as_sect_id" Then
                                        new_drive_row("belmemex_as_sect_id") = new_asset_section_id
                                    ElseIf drvCol.ColumnName = "belmemex_mloc_id" Then
                                        new_drive_row("belmemex_mloc_id") = equivalent_as_type_mloc_id(i)
                                    Else
                                        ' Null columns are skipped and keep the new row's default
                                        ' value.
                                        If drvRow(drvCol.ColumnName) IsNot DBNull.Value Then
                                            new_drive_row(drvCol.ColumnName) = drvRow(drvCol.ColumnName)
                                        End If
                                    End If
                                    Application.DoEvents()
                                Next
                                temp_dataset.Tables(0).Rows.Add(new_drive_row)
                                Application.DoEvents()
                            Next

                            Application.DoEvents()
                        Next
                        ' GetXml writes the data without an inline schema.
                        currentrow("data_value_temp") = temp_dataset.GetXml
                    Next
                    alert_alarm_dataset.Tables(0).Columns.Remove("data_value")
                    alert_alarm_dataset.Tables(0).Columns("data_value_temp").ColumnName = "data_value"
                    ' Converting the text to ASCII bytes first sends data_value through
                    ' UpdateDatatable's Byte() branch, instead of having the string re-encoded as
                    ' Unicode, which UpdateDatatable does when no encoding is passed.
                    convertStrColToAscii(alert_alarm_dataset.Tables(0), "data_value")
                    UpdateDatatable(sql_connection, alert_alarm_dataset.Tables(0))
                End If
            End If
        Catch ex As Exception
            log_string &= "updateAlertAlarm - " & ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Replaces a text column with a Byte() column of the same name holding the ASCII bytes of each
    ''' value. The new column is added with a _tmp suffix, filled, and renamed in Finally after the
    ''' original is dropped, so the swap happens even if a row fails; rows not reached keep DBNull
    ''' and the error is discarded. The replacement ends up last in the column list.
    ''' </summary>
    Private Sub convertStrColToAscii(ByRef source_datatable As DataTable, column_name As String)
        Dim ascii As New ASCIIEncoding
        ' Used only for its type, Byte(), when the new column is declared; its contents are never
        ' read.
        Dim reserved_bytes(2) As Byte
        Try
            source_datatable.Columns.Add(column_name & "_tmp", reserved_bytes.GetType)
            For Each currentrow As DataRow In source_datatable.Rows
                currentrow(column_name & "_tmp") = ascii.GetBytes(currentrow(column_name))
            Next
        Catch ex As Exception
        Finally
            If source_datatable.Columns.Contains(column_name & "_tmp") Then
                If source_datatable.Columns.Contains(column_name) Then
                    source_datatable.Columns.Remove(column_name)
                End If
                source_datatable.Columns(column_name & "_tmp").ColumnName = column_name
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Moves the asset's tests of types 21 and 24 from old sections to their equivalent new
    ''' sections. For each test event it loads the event and its related rows, builds a copy with
    ''' section, measurement id and meas_loc_uuid remapped, inserts the copy table by table, then
    ''' deletes the originals. The new-section meas_location rows must already exist for the
    ''' remapping to find pairs.
    ''' </summary>
    Private Sub copyAndDeleteAssetDriveTests(sql_connection As SqlConnection, ByVal asset_uuid As String, Optional ByRef log_string As String = "")
        Dim belmemex_equivalent_as_sect_id As Integer
        Dim sql_asset_section_row As DataRow
        Dim rule_db, current_drive_test_set As New DataSet
        Dim meas_equivalent, new_test_dataset As New DataSet
        Dim sql_query As String = ""
        Try
            ' These seven old sections are exactly the ones with a Case below, so the equivalent
            ' section is set for every row returned.
            sql_query = "SELECT test_type_id,belmemex_as_sect_id,gmt_event from belmemex_test_event where asset_uuid=@asset_uuid and test_type_id in (21,24)  and belmemex_as_Sect_id in (1,2,3,4,5,19,21)"
            fillQry(sql_connection, sql_query, rule_db, "belmemex_test_event", textParameter("@asset_uuid", asset_uuid))
            Application.DoEvents()
            For Each sql_asset_section_row In rule_db.Tables(0).Rows
                Application.DoEvents()
                ' The pairs match the drive measurement mapping: 1 to 29, 2 to 30, 3 to 33, 4 to
                ' 31, 5 to 34, 19 to 36 and 21 to 35.
                Select Case sql_asset_section_row("belmemex_as_sect_id").ToString.Trim
                    Case "1"
                        belmemex_equivalent_as_sect_id = 29
                    Case "2"
                        belmemex_equivalent_as_sect_id = 30
                    Case "3"
                        belmemex_equivalent_as_sect_id = 33
                    Case "4"
                        belmemex_equivalent_as_sect_id = 31
                    Case "5"
                        belmemex_equivalent_as_sect_id = 34
                    Case "21"
                        belmemex_equivalent_as_sect_id = 35
                    Case "19"
                        belmemex_equivalent_as_sect_id = 36
                End Select
                current_drive_test_set = New DataSet
                current_drive_test_set = getTestEventDataSet(sql_connection, asset_uuid, sql_asset_section_row("gmt_event").ToString, sql_asset_section_row("test_type_id").ToString, sql_asset_section_row("belmemex_as_sect_id").ToString, log_string)
                meas_equivalent = getMeasLocationEquivalent(sql_connection, asset_uuid, sql_asset_section_row("belmemex_as_sect_id").ToString.Trim, belmemex_equivalent_as_sect_id)
                new_test_dataset = replaceOldTestDataSetWithNewValues(current_drive_test_set, meas_equivalent, belmemex_equivalent_as_sect_id)
                'Exchanging meas_location and belmemex_test_event
                For Each currentTable As DataTable In new_test_dataset.Tables
                    Application.DoEvents()
                    InsertDatatable(sql_connection, currentTable)
                    Application.DoEvents()
                Next
                'Delete test
                For i = current_drive_test_set.Tables.Count - 1 To 0 Step -1
                    Application.DoEvents()
                    DeleteDatatable(sql_connection, current_drive_test_set.Tables(i))
                    Application.DoEvents()
                Next
                Application.DoEvents()
            Next
        Catch ex As Exception
            log_string &= "copyAndDeleteAssetDriveTests - " & ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Collects one test event and everything tied to it into a DataSet, one table per source,
    ''' selected by asset, gmt_event, test type and section. The meas_event rows are the link: their
    ''' meas_loc_uuid values drive the queries for numeric data, alarm registrations, raw data and
    ''' peaks. The table order built here is the order in which copies are inserted and, reversed,
    ''' originals deleted.
    ''' </summary>
    Private Function getTestEventDataSet(sql_connection As SqlConnection, asset_uuid As String, gmt_event As String, test_type_id As Integer, belmemex_as_sect_id As Integer, Optional ByRef log_string As String = "") As DataSet
        Dim returned_dataset, tempDS As New DataSet
        Dim sql_query As String = ""
        Dim meas_location_uuid_list As String = ""
        Try
            ' gmt_event is the text read from the event row, placed between quotes as is; the
            ' Integer arguments are turned back into text the same way.
            sql_query = "SELECT * from belmemex_test_event where asset_uuid=@asset_uuid and gmt_event='" & gmt_event & "' and test_type_id='" & test_type_id & "' and belmemex_as_sect_id='" & belmemex_as_sect_id & "'"
            fillQry(sql_connection, sql_query, returned_dataset, "belmemex_test_event", textParameter("@asset_uuid", asset_uuid))
            Application.DoEvents()
            sql_query = "SELECT * from belmemex_test_event_num_data where asset_uuid=@asset_uuid and gmt_event='" & gmt_event & "' and test_type_id='" & test_type_id & "' and belmemex_as_sect_id='" & belmemex_as_sect_id & "'"
            fillQry(sql_connection, sql_query, tempDS, "belmemex_test_event_num_data", textParameter("@asset_uuid", asset_uuid))
            ' Merge adds the filled table to returned_dataset under its own name.
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
            tempDS = New DataSet
            sql_query = "SELECT * from belmemex_test_event_chr_data where asset_uuid=@asset_uuid and gmt_event='" & gmt_event & "' and test_type_id='" & test_type_id & "' and belmemex_as_sect_id='" & belmemex_as_sect_id & "'"
            fillQry(sql_connection, sql_query, tempDS, "belmemex_test_event_chr_data", textParameter("@asset_uuid", asset_uuid))
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
            tempDS = New DataSet
            ' meas_event rows are matched on gmt_event, limited to this asset's meas locations in
            ' the section.
            sql_query = "SELECT * from meas_event where gmt_event='" & gmt_event & "' and meas_loc_uuid in (select uuid from meas_location where asset_uuid=@asset_uuid and lc_belmemex_as_sect_id='" & belmemex_as_sect_id & "')"
            fillQry(sql_connection, sql_query, tempDS, "meas_event", textParameter("@asset_uuid", asset_uuid))
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
            ' tempDS still holds the meas_event rows here, so the list must be built before tempDS
            ' is replaced for the next query.
            For i = 0 To tempDS.Tables(0).Rows.Count - 1
                Application.DoEvents()
                ' Values are quoted and comma separated, so three rows give 'a','b','c' for the IN
                ' lists below. With no meas_event rows the list is empty, each IN () query fails
                ' inside fillQry and none of the four tables below is added.
                meas_location_uuid_list &= "'" & tempDS.Tables(0).Rows(i)("meas_loc_uuid").ToString & "'"
                If i < tempDS.Tables(0).Rows.Count - 1 Then
                    meas_location_uuid_list &= ","
                End If
                Application.DoEvents()
            Next
            tempDS = New DataSet
            sql_query = "SELECT * from mevent_num_data where gmt_event='" & gmt_event & "' and meas_loc_uuid in (" & meas_location_uuid_list & ")"
            ' These queries take no asset parameter; the UUID list already limits them to the
            ' asset.
            fillQry(sql_connection, sql_query, tempDS, "mevent_num_data")
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
            tempDS = New DataSet
            ' Alarm rows are matched on gmt_alarm_start equal to the event time.
            sql_query = "SELECT * from spa_alarm_reg where gmt_alarm_start='" & gmt_event & "' and meas_loc_uuid in (" & meas_location_uuid_list & ")"
            fillQry(sql_connection, sql_query, tempDS, "spa_alarm_reg")
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
            tempDS = New DataSet
            sql_query = "SELECT * from BelmeMex_sp_raw_data where gmt_event='" & gmt_event & "' and meas_loc_uuid in (" & meas_location_uuid_list & ")"
            fillQry(sql_connection, sql_query, tempDS, "BelmeMex_sp_raw_data")
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
            tempDS = New DataSet
            sql_query = "SELECT * from BelmeMex_spa_peak where gmt_event='" & gmt_event & "' and meas_loc_uuid in (" & meas_location_uuid_list & ")"
            fillQry(sql_connection, sql_query, tempDS, "BelmeMex_spa_peak")
            returned_dataset.Merge(tempDS)
            Application.DoEvents()
        Catch ex As Exception
            log_string &= "getTestEventDataSet - " & ex.Message & NewLine
            Throw ex
        End Try
        Return returned_dataset
    End Function
    ''' <summary>
    ''' Pairs each of the asset's meas locations in the old section with its counterpart in the new
    ''' section, matched on ml site, id and type code plus the reference eu site, id, type code and
    ''' measurement type id. The WHERE on new.meas_loc_uuid drops old rows with no counterpart, so
    ''' only matched pairs return, and one old id can appear more than once. Errors are discarded
    ''' and an empty DataSet is returned.
    ''' </summary>
    Private Function getMeasLocationEquivalent(sql_connection As SqlConnection, asset_uuid As String, old_belmemex_as_sect_id As String, new_belmemex_as_sect_id As String) As DataSet
        Dim returned_dataset As New DataSet
        Dim sql_query As String
        Try
            sql_query = "select old.lc_belmemex_mloc_id as old_belmemex_mloc_id, old.lc_belmemex_as_sect_id as  old_belmemex_as_sect_id,old.meas_loc_uuid as old_meas_loc_uuid, new.lc_belmemex_mloc_id, new.lc_belmemex_as_sect_id, new.meas_loc_uuid, new.ml_db_site, new.ml_db_id, new.ml_type_code, new.belmemex_mloc_type_id,new.eu_db_site,new.eu_db_id,new.eu_type_code,new.user_tag_ident from (select meas_location.lc_belmemex_mloc_id, meas_location.lc_belmemex_as_sect_id, meas_location.uuid as meas_loc_uuid, meas_location.ml_db_site, meas_location.ml_db_id, meas_location.ml_type_code,ref_BelmeMex_meas_loc.belmemex_mloc_type_id,ref_BelmeMex_meas_loc.eu_db_site, ref_BelmeMex_meas_loc.eu_db_id, ref_BelmeMex_meas_loc.eu_type_code,meas_location.user_tag_ident from meas_location left join ref_BelmeMex_meas_loc on meas_location.lc_belmemex_mloc_id=ref_BelmeMex_meas_loc.belmemex_mloc_id where asset_uuid=@asset_uuid and lc_belmemex_as_sect_id='" & old_belmemex_as_sect_id & "' ) old Left Join ( select meas_location.lc_belmemex_mloc_id, meas_location.lc_belmemex_as_sect_id, meas_location.uuid as meas_loc_uuid,  meas_location.ml_db_site, meas_location.ml_db_id, meas_location.ml_type_code,  ref_BelmeMex_meas_loc.belmemex_mloc_type_id, ref_BelmeMex_meas_loc.eu_db_site, ref_BelmeMex_meas_loc.eu_db_id, ref_BelmeMex_meas_loc.eu_type_code, meas_location.user_tag_ident from meas_location left join ref_BelmeMex_meas_loc on meas_location.lc_belmemex_mloc_id=ref_BelmeMex_meas_loc.belmemex_mloc_id where asset_uuid=@asset_uuid and lc_belmemex_as_sect_id='" & new_belmemex_as_sect_id & "' ) new on old.ml_db_site=new.ml_db_site and old.ml_db_id =new.ml_db_id and old.ml_type_code=new.ml_type_code and old.eu_db_site=new.eu_db_site and old.eu_db_id =new.eu_db_id and old.eu_type_code=new.eu_type_code and old.belmemex_mloc_type_id=new.belmemex_mloc_type_id where new.meas_loc_uuid is not null order by lc_belmemex_mloc_id, old_belmemex_mloc_id asc"
            fillQry(sql_connection, sql_query, returned_dataset, "meas_location", textParameter("@asset_uuid", asset_uuid))
        Catch ex As Exception
        End Try
        Return returned_dataset
    End Function
    ''' <summary>
    ''' Returns a remapped copy of a test event DataSet and leaves incoming_dataset as it was, which
    ''' the caller needs to delete the originals by their old keys. Event tables get the new section
    ''' and, where they have belmemex_mloc_id, the paired new id; dependent tables get the paired
    ''' meas_loc_uuid and a new uuid. Any error, such as a table missing from the DataSet, ends the
    ''' mapping and returns the copy as far as it got.
    ''' </summary>
    Private Function replaceOldTestDataSetWithNewValues(ByRef incoming_dataset As DataSet, new_meas_location_dataset As DataSet, new_sect_id As String) As DataSet
        Dim checker_str As String = ""
        Dim parent_tables() As String = {"belmemex_test_event", "belmemex_test_event_num_data", "belmemex_test_event_chr_data"}
        Dim child_table() As String = {"meas_event", "mevent_num_data", "spa_alarm_reg", "BelmeMex_sp_raw_data", "BelmeMex_spa_peak"}
        Dim return_dataset As New DataSet
        Try
            return_dataset = incoming_dataset.Copy()
            For Each currentTable In parent_tables
                Application.DoEvents()
                For Each drive_row As DataRow In return_dataset.Tables(currentTable).Rows
                    ' Every event row gets the new section, whether or not its measurement id has
                    ' a pair.
                    drive_row("belmemex_as_sect_id") = new_sect_id
                    If return_dataset.Tables(currentTable).Columns.Contains("belmemex_mloc_id") Then
                        ' Several matches resolve to the first, the lowest new id by the pairing
                        ' query's order; no match leaves the old id in place.
                        Dim equivalent_meas_location_array = new_meas_location_dataset.Tables(0).Select("old_belmemex_mloc_id='" & drive_row("belmemex_mloc_id").ToString & "'")
                        If equivalent_meas_location_array.Length = 1 Then
                            drive_row("belmemex_mloc_id") = equivalent_meas_location_array(0)("lc_belmemex_mloc_id")
                        ElseIf equivalent_meas_location_array.Length > 1 Then
                            drive_row("belmemex_mloc_id") = equivalent_meas_location_array(0)("lc_belmemex_mloc_id")
                        Else
                            checker_str = ""
                        End If
                    End If
                Next
                Application.DoEvents()
            Next

            For Each currentTable In child_table
                Application.DoEvents()
                For Each drive_row As DataRow In return_dataset.Tables(currentTable).Rows
                    ' Rows whose meas location has no pair keep their old meas_loc_uuid.
                    Dim equivalent_meas_location_array = new_meas_location_dataset.Tables(0).Select("old_meas_loc_uuid='" & drive_row("meas_loc_uuid").ToString & "'")
                    If equivalent_meas_location_array.Length = 1 Then
                        drive_row("meas_loc_uuid") = equivalent_meas_location_array(0)("meas_loc_uuid")
                    ElseIf equivalent_meas_location_array.Length > 1 Then
                        drive_row("meas_loc_uuid") = equivalent_meas_location_array(0)("meas_loc_uuid")
                    Else
                        checker_str = ""
                    End If
                    If return_dataset.Tables(currentTable).Columns.Contains("uuid") Then
                        ' A new uuid keeps the inserted copy distinct from the original row, which
                        ' still exists until the deletes run.
                        drive_row("uuid") = Guid.NewGuid.ToString
                    End If
                Next
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try
        Return return_dataset
    End Function
    'Nameplate catchup section
    Private Sub npNumCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_type_id As String, Optional ByRef log_string As String = "")
        Dim asset_data_ds As New DataSet
        Dim sql_retrieval_Qry, sql_insertion_Qry, sql_insertion_start As String
        sql_retrieval_Qry = ""
        sql_insertion_Qry = ""
        sql_insertion_start = "insert into asset_num_data(asset_org_site,an_db_site, an_db_id, an_type_code, eu_db_site, eu_db_id, eu_type_code,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("
        Try
            ' The NOT IN sits in the join's ON clause, yet existing codes are still left out:
            ' their unmatched, NULL-filled rows fail the WHERE on num_or_chr = 'N' and are
            ' dropped.
            sql_retrieval_Qry = "select ref_belmemex_as_nc_type.anc_db_site as an_db_site,ref_belmemex_as_nc_type.anc_db_id as an_db_id,ref_belmemex_as_nc_type.anc_type_code as an_type_code, ref_belmemex_as_nc_type.eu_db_site, ref_belmemex_as_nc_type.eu_db_id, ref_belmemex_as_nc_type.eu_type_code from ref_belmemex_grp_as_nc_type left join ref_belmemex_as_nc_type on ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id=ref_belmemex_as_nc_type.belmemex_as_nc_type_id and ref_belmemex_as_nc_type.anc_type_code not in ( select an_type_code as anc_type_code from asset_num_data where  asset_UUID=@asset_uuid) where ref_belmemex_as_nc_type.num_or_chr='N' and belmemex_as_type_id=" & belmemex_as_type_id
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ref_belmemex_grp_as_nc_type", textParameter("@asset_uuid", asset_uuid))
            For Each currentrow As DataRow In asset_data_ds.Tables(0).Rows
                Application.DoEvents()
                ' Each row gets site, id and type code plus the eu keys from the reference row; no
                ' data_value is written.
                sql_insertion_Qry = sql_insertion_start & "@asset_org_site,'" & currentrow("an_db_site").ToString & "'," & currentrow("an_db_id").ToString & "," & currentrow("an_type_code").ToString & ",'" & currentrow("eu_db_site").ToString & "'," & currentrow("eu_db_id").ToString & "," & currentrow("eu_type_code").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                execNonQry(sql_connection, sql_insertion_Qry, textParameter("@asset_org_site", asset_org_site), textParameter("@asset_uuid", asset_uuid))
                Application.DoEvents()
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' The character counterpart of the numeric step: the same query shape with num_or_chr = 'C',
    ''' writing asset_chr_data with ac_ column names.
    ''' </summary>
    Private Sub npChrCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_type_id As String, Optional ByRef log_string As String = "")
        Dim asset_data_ds As New DataSet
        Dim sql_retrieval_Qry, sql_insertion_Qry, sql_insertion_start As String
        sql_retrieval_Qry = ""
        sql_insertion_Qry = ""
        sql_insertion_start = "insert into asset_chr_data(asset_org_site,ac_db_site, ac_db_id, ac_type_code, eu_db_site, eu_db_id, eu_type_code,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("
        Try
            sql_retrieval_Qry = "select ref_belmemex_as_nc_type.anc_db_site as ac_db_site,ref_belmemex_as_nc_type.anc_db_id as ac_db_id,ref_belmemex_as_nc_type.anc_type_code as ac_type_code, ref_belmemex_as_nc_type.eu_db_site, ref_belmemex_as_nc_type.eu_db_id, ref_belmemex_as_nc_type.eu_type_code from ref_belmemex_grp_as_nc_type left join ref_belmemex_as_nc_type on ref_belmemex_grp_as_nc_type.belmemex_as_nc_type_id=ref_belmemex_as_nc_type.belmemex_as_nc_type_id and ref_belmemex_as_nc_type.anc_type_code not in ( select ac_type_code as anc_type_code from asset_chr_data where  asset_UUID=@asset_uuid) where ref_belmemex_as_nc_type.num_or_chr='C' and belmemex_as_type_id=" & belmemex_as_type_id
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ref_belmemex_grp_as_nc_type", textParameter("@asset_uuid", asset_uuid))
            For Each currentrow As DataRow In asset_data_ds.Tables(0).Rows
                Application.DoEvents()
                sql_insertion_Qry = sql_insertion_start & "@asset_org_site,'" & currentrow("ac_db_site").ToString & "'," & currentrow("ac_db_id").ToString & "," & currentrow("ac_type_code").ToString & ",'" & currentrow("eu_db_site").ToString & "'," & currentrow("eu_db_id").ToString & "," & currentrow("eu_type_code").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                execNonQry(sql_connection, sql_insertion_Qry, textParameter("@asset_org_site", asset_org_site), textParameter("@asset_uuid", asset_uuid))
                Application.DoEvents()
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Adds missing ts_test_location rows. For each test type of the asset's sections with no row
    ''' yet, it picks the test location item matching section, tech class, excite type and drive
    ''' flag, and inserts that item. The excite type is the asset's character value with
    ''' ac_type_code 14, and 0 when that row is absent or null.
    ''' </summary>
    Private Sub tsTestLocationCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal sections_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim asset_data_ds, BelmeMex_test_loc_items_ds As New DataSet
        Dim drive_row() As DataRow
        Dim has_drive_value As Integer = 0
        Dim resultsDB_data_value As Integer = 0
        Dim belmemex_as_sect_id_list, sql_retrieval_Qry, sql_insertion_Qry, sql_insertion_start_num As String
        belmemex_as_sect_id_list = ""
        sql_retrieval_Qry = ""
        sql_insertion_Qry = ""
        sql_insertion_start_num = "insert into ts_test_location(asset_org_site,test_type_id,belmemex_as_sect_id,belmemex_tech_class_id,test_loc_item_id,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("

        Try
            sql_retrieval_Qry = "SELECT BelmeMex_test_loc_items.Test_Loc_item_ID, BelmeMex_test_location.belmemex_as_sect_id,BelmeMex_test_location.has_drive,BelmeMex_test_location.belmemex_tech_class_id,BelmeMex_test_location.excite_type from BelmeMex_test_loc_items left join BelmeMex_test_location on BelmeMex_test_loc_items.Test_Loc_ID=BelmeMex_test_location.Test_Loc_ID where Test_Loc_type_ID =0 and display=1 order by belmemex_as_sect_id,has_drive,belmemex_tech_class_id asc"
            ' Only items with Test_Loc_type_ID 0 and display 1 are candidates.
            fillQry(sql_connection, sql_retrieval_Qry, BelmeMex_test_loc_items_ds, "BelmeMex_test_loc_items")

            asset_data_ds = New DataSet
            sql_retrieval_Qry = "SELECT count(*) from drive_on_asset where asset_UUID=@asset_uuid"
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "drive_on_asset", textParameter("@asset_uuid", asset_uuid))

            ' This is a count of drive rows, reduced to a 0 or 1 flag that is compared as text
            ' with has_drive. For example, a count of 2 matches a stored has_drive of 1.
            has_drive_value = If(CInt(asset_data_ds.Tables(0).Rows(0)(0)) > 0, 1, 0)

            asset_data_ds = New DataSet
            sql_retrieval_Qry = "SELECT data_value from asset_chr_data where ac_type_code=14 and asset_UUID=@asset_uuid"
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "asset_chr_data", textParameter("@asset_uuid", asset_uuid))

            If asset_data_ds.Tables(0).Rows.Count > 0 Then
                If asset_data_ds.Tables(0).Rows(0)("data_value") IsNot DBNull.Value Then
                    ' The text value is converted implicitly to Integer, so a non-numeric value
                    ' throws.
                    resultsDB_data_value = asset_data_ds.Tables(0).Rows(0)("data_value").ToString
                End If
            End If

            For Each Colrow In sections_dataset.Tables(0).Rows
                ' For sections 29 and 33 this builds "29,33," and the trailing comma is removed
                ' below; with no sections the string is empty and the removal throws.
                belmemex_as_sect_id_list &= Colrow("belmemex_as_sect_id").ToString & ","
            Next

            belmemex_as_sect_id_list = belmemex_as_sect_id_list.Remove(belmemex_as_sect_id_list.Length - 1, 1)
            asset_data_ds = New DataSet
            sql_retrieval_Qry = "SELECT * FROM  ref_BelmeMex_sect_test_type f where not exists ( select 1 from ts_test_location l where f.test_type_id=l.test_type_id and f.belmemex_as_sect_id=l.belmemex_as_sect_id and l.asset_UUID=@asset_uuid) and belmemex_as_sect_id in (" & belmemex_as_sect_id_list & ")"
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ref_BelmeMex_sect_test_type", textParameter("@asset_uuid", asset_uuid))
            For Each currentrow As DataRow In asset_data_ds.Tables(0).Rows
                ' All four values are compared as text. If no item matches, drive_row(0) throws,
                ' the step logs and rethrows, and the rest of the run is skipped.
                drive_row = BelmeMex_test_loc_items_ds.Tables("BelmeMex_test_loc_items").Select("belmemex_as_sect_id='" & currentrow("belmemex_as_sect_id").ToString & "' and belmemex_tech_class_id='" & currentrow("belmemex_tech_class_id").ToString & "' and excite_type='" & resultsDB_data_value & "' and has_drive='" & has_drive_value & "'")
                sql_insertion_Qry = sql_insertion_start_num & "@asset_org_site," & currentrow("test_type_id").ToString & "," & currentrow("belmemex_as_sect_id").ToString & "," & currentrow("belmemex_tech_class_id").ToString & "," & drive_row(0)("Test_Loc_item_ID").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                execNonQry(sql_connection, sql_insertion_Qry, textParameter("@asset_org_site", asset_org_site), textParameter("@asset_uuid", asset_uuid))
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a meas_location row for each reference test measurement of the asset's sections
    ''' whose id the asset hasn't used yet.
    ''' </summary>
    Private Sub measLocationCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_type_id As String, ByVal sections_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim asset_data_ds As New DataSet
        Dim sql_retrieval_Qry, sql_insertion_locitems, sql_insertion_start_num, belmemex_as_sect_id_list As String
        sql_retrieval_Qry = ""
        sql_insertion_locitems = ""
        belmemex_as_sect_id_list = ""
        sql_insertion_start_num = "insert into meas_location(meas_loc_site,ml_db_site, ml_db_id, ml_type_code, segment_or_asset, asset_org_site, user_tag_ident,lc_belmemex_mloc_id,lc_belmemex_as_sect_id,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("

        Try
            For i = 0 To sections_dataset.Tables(0).Rows.Count - 1
                ' Builds lists such as "29 ,33 "; the spaces are harmless inside IN.
                belmemex_as_sect_id_list &= sections_dataset.Tables(0).Rows(i)("belmemex_as_sect_id") & " "
                If i < sections_dataset.Tables(0).Rows.Count - 1 Then
                    belmemex_as_sect_id_list &= ","
                End If
            Next
            ' Both joined tables carry belmemex_mloc_id and belmemex_as_sect_id, and the data
            ' adapter names a repeated column with an added number, so the unsuffixed columns read
            ' below come from ref_BelmeMex_test_mloc, the first table.
            sql_retrieval_Qry = "select *,'A' as 'segment_or_asset' from ref_BelmeMex_test_mloc left join ref_belmemex_meas_loc on ref_BelmeMex_test_mloc.belmemex_mloc_id=ref_belmemex_meas_loc.belmemex_mloc_id where ref_BelmeMex_test_mloc.belmemex_as_sect_id in (" & belmemex_as_sect_id_list & ")  and ref_BelmeMex_test_mloc.belmemex_mloc_id not in ( select lc_belmemex_mloc_id as belmemex_mloc_id from meas_location where asset_UUID=@asset_uuid) order by test_type_id asc"
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ref_BelmeMex_test_mloc", textParameter("@asset_uuid", asset_uuid))
            For Each currentrow As DataRow In asset_data_ds.Tables(0).Rows
                sql_insertion_locitems = sql_insertion_start_num & "@asset_org_site,'" & currentrow("ml_db_site").ToString & "'," & currentrow("ml_db_id").ToString & "," & currentrow("ml_type_code").ToString & ",'" & currentrow("segment_or_asset").ToString & "',@asset_org_site,@user_tag_ident," & currentrow("belmemex_mloc_id").ToString & "," & currentrow("belmemex_as_sect_id").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                execNonQry(sql_connection, sql_insertion_locitems, textParameter("@asset_org_site", asset_org_site), textParameter("@user_tag_ident", currentrow("belmemex_ml_name").ToString), textParameter("@asset_uuid", asset_uuid))
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Ensures a ts_probe row for every combination of tech class, asset section and test type
    ''' listed in ref_BelmeMex_sect_test_type. It runs one query per tech class and section pair, so
    ''' 3 classes and 4 sections mean 12 queries, and each new row gets probe_id -1.
    ''' </summary>
    Private Sub probeCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal tech_class_dataset As DataSet, ByVal sections_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim asset_data_ds As New DataSet
        Dim asset_tech_class_id, sql_retrieval_Qry, sql_insertion_Qry, sql_insertion_start_num As String
        asset_tech_class_id = ""
        sql_retrieval_Qry = ""
        sql_insertion_Qry = ""
        sql_insertion_start_num = "insert into ts_probe(probe_id,asset_org_site,test_type_id,belmemex_as_sect_id,belmemex_tech_class_id,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("
        Try
            For Each currentrow As DataRow In tech_class_dataset.Tables(0).Rows
                asset_tech_class_id = currentrow("belmemex_tech_class_id").ToString
                For Each sect_row As DataRow In sections_dataset.Tables(0).Rows
                    sql_retrieval_Qry = "select * from ref_BelmeMex_sect_test_type where belmemex_as_sect_id=" & sect_row("belmemex_as_sect_id").ToString & " and belmemex_tech_class_id=" & asset_tech_class_id & " and test_type_id not in (select test_type_id from ts_probe where belmemex_tech_class_id=" & asset_tech_class_id & " and asset_UUID=@asset_uuid and belmemex_as_sect_id=" & sect_row("belmemex_as_sect_id").ToString & ") order by test_type_id asc"
                    ' fillQry gives asset_data_ds a fresh DataSet each time, so rows from the
                    ' previous pair are not carried over.
                    fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ref_BelmeMex_sect_test_type", textParameter("@asset_uuid", asset_uuid))
                    For Each newrow As DataRow In asset_data_ds.Tables(0).Rows
                        sql_insertion_Qry = sql_insertion_start_num & "-1,@asset_org_site," & newrow("test_type_id").ToString & "," & sect_row("belmemex_as_sect_id").ToString & "," & asset_tech_class_id & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                        execNonQry(sql_connection, sql_insertion_Qry, textParameter("@asset_org_site", asset_org_site), textParameter("@asset_uuid", asset_uuid))
                    Next
                Next
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Copies global test-setup values whose belmemex_g_ts_id equals the asset type id into
    ''' ts_asset_num_data, leaving out ts_ids the asset already has.
    ''' </summary>
    Private Sub tsNumCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_type_id As String, Optional ByRef log_string As String = "")
        Dim asset_data_ds As New DataSet
        Dim sql_retrieval_Qry, sql_insertion_Qry, sql_insertion_start As String
        sql_retrieval_Qry = ""
        sql_insertion_Qry = ""
        sql_insertion_start = "insert into ts_asset_num_data(asset_org_site,ts_id,data_value,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,asset_UUID,UUID) VALUES ("
        Try
            sql_retrieval_Qry = "select * from ts_belmemex_global_num_data where ts_id not in(select ts_id from ts_asset_num_data where asset_UUID = @asset_uuid) and belmemex_g_ts_id=" & belmemex_as_type_id
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ts_belmemex_global_num_data", textParameter("@asset_uuid", asset_uuid))
            For Each currentrow As DataRow In asset_data_ds.Tables(0).Rows
                ' data_value is concatenated unquoted. A NULL gives an empty value, and execNonQry
                ' passes the failure on.
                sql_insertion_Qry = sql_insertion_start & "@asset_org_site," & currentrow("ts_id").ToString & "," & currentrow("data_value").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,@asset_uuid,'" & Guid.NewGuid.ToString & "')"
                execNonQry(sql_connection, sql_insertion_Qry, textParameter("@asset_org_site", asset_org_site), textParameter("@asset_uuid", asset_uuid))
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Adds a pretest note (msg_type_id 8) for each test type of the asset's sections that has
    ''' none. Each note is a messages row, an asset_msgs link and a msg_chr_data row holding the
    ''' test type id. The asset must already have at least one type 8 message, because its
    ''' agent_uuid and gmt_created are reused. Without one, no notes are added.
    ''' </summary>
    Private Sub pretestNotesCatchupOnAsset(sql_connection As SqlConnection, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal belmemex_as_type_id As String, Optional ByRef log_string As String = "")
        Dim uuid As Guid
        Dim asset_data_ds, ref_belmemex_pre_test_msgs, messages As New DataSet
        Dim sql_retrieval_Qry, sql_insertion_Qry, sql_insertion_start_num, sql_insertion_start_asset_msgs, sql_insertion_start_msg_chr_data, str_msg_data As String
        Dim data_value As Byte()
        sql_retrieval_Qry = ""
        str_msg_data = ""
        sql_insertion_Qry = ""
        sql_insertion_start_num = "insert into messages(msg_class_id,msg_type_id,agent_uuid,title,gmt_created,data_value,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,UUID) VALUES ("
        sql_insertion_start_asset_msgs = "insert into asset_msgs(UUID, msg_UUID, asset_org_site,asset_UUID,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending) VALUES ("
        sql_insertion_start_msg_chr_data = "insert into msg_chr_data(belmemex_msg_nc_type_id, eu_db_site, eu_db_id, eu_type_code, data_value,gmt_last_updated,last_upd_db_site,last_upd_db_id,rstat_type_code,lc_IsPending,msg_UUID,UUID) VALUES ("
        Try
            'getting messages
            sql_retrieval_Qry = "select * from ref_belmemex_pre_test_msgs"
            fillQry(sql_connection, sql_retrieval_Qry, ref_belmemex_pre_test_msgs, "ref_belmemex_pre_test_msgs")

            'getting agent uuid and gmt created
            sql_retrieval_Qry = "select top 1 agent_uuid,gmt_created from messages where msg_type_id=8 and UUID in(select msg_UUID as UUID from asset_msgs where asset_UUID = @asset_uuid)"
            fillQry(sql_connection, sql_retrieval_Qry, messages, "messages", textParameter("@asset_uuid", asset_uuid))
            If messages.Tables(0).Rows.Count = 0 Then
                Return
            End If

            'select test_type_id for which pre test msgs are not present
            sql_retrieval_Qry = "select distinct test_type_id  from ref_BelmeMex_sect_test_type where belmemex_as_sect_id in (select belmemex_as_sect_id from ref_BelmeMex_as_sect_type where belmemex_as_type_id=" & belmemex_as_type_id & ")and test_type_id not in (select  msg_chr_data.data_value as test_type_id from asset_msgs left join messages  on (asset_msgs.msg_UUID=messages.UUID) left join msg_chr_data on (msg_chr_data.msg_UUID=messages.UUID) where msg_type_id=8 and  asset_UUID = @asset_uuid)"
            fillQry(sql_connection, sql_retrieval_Qry, asset_data_ds, "ref_BelmeMex_sect_test_type", textParameter("@asset_uuid", asset_uuid))
            For Each newrow As DataRow In asset_data_ds.Tables(0).Rows

                uuid = Guid.NewGuid

                Dim ascii_encoding As New ASCIIEncoding
                Dim insertrow() As DataRow
                ' Test types with no text in ref_belmemex_pre_test_msgs get no note.
                insertrow = ref_belmemex_pre_test_msgs.Tables(0).Select("test_type_id=" & newrow("test_type_id").ToString)
                If insertrow.Length > 0 Then
                    str_msg_data = insertrow(0)("message").ToString()
                    data_value = ascii_encoding.GetBytes(str_msg_data)

                    ' messages goes through ExecuteInsertQuery so the byte array travels as an
                    ' image parameter; the new note reuses the existing note's agent_uuid and
                    ' gmt_created.
                    ExecuteInsertQuery(sql_connection,
                                                              "messages",
                                                              New String() {"msg_class_id", "msg_type_id", "agent_uuid", "title", "gmt_created", "data_value", "gmt_last_updated", "last_upd_db_site", "last_upd_db_id", "rstat_type_code", "lc_IsPending", "UUID"},
                                                              New String() {"numeric", "numeric", "character", "character", "character", "image", "character", "character", "numeric", "numeric", "numeric", "guid"},
                                                              New Object() {1, 8, messages.Tables(0).Rows(0)("agent_uuid").ToString, "Pretest Note", messages.Tables(0).Rows(0)("gmt_created").ToString, data_value, _GMTUpdatedStr, _BELMEMEX_SITE, 0, 1, 0, uuid.ToString})

                    ' uuid ties the three rows together: it is the message UUID, the asset_msgs
                    ' msg_UUID and the msg_chr_data msg_UUID.
                    sql_insertion_Qry = sql_insertion_start_asset_msgs & "'" & System.Guid.NewGuid.ToString() & "','" & uuid.ToString & "',@asset_org_site,@asset_uuid,'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0)"
                    execNonQry(sql_connection, sql_insertion_Qry, textParameter("@asset_org_site", asset_org_site), textParameter("@asset_uuid", asset_uuid))

                    ' data_value holds the test type id, the value the exclusion query compares,
                    ' so later runs pass over this test type; the other leading values are fixed.
                    sql_insertion_Qry = sql_insertion_start_msg_chr_data & "2,'0000000000000000',0,241," & newrow("test_type_id").ToString & ",'" & _GMTUpdatedStr & "','" & _BELMEMEX_SITE & "',0,1,0,'" & uuid.ToString & "','" & Guid.NewGuid.ToString & "')"
                    execNonQry(sql_connection, sql_insertion_Qry)
                End If
            Next
        Catch ex As Exception
            log_string &= ex.Message & NewLine
            Throw ex
        End Try
    End Sub

    ' Runs on a configured belmemex / segment basis
    ' retrieves dataset of tech classes
    Private Sub getTechClasses(sql_connection As SqlConnection, ByRef tech_class_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim sql_query As String

        sql_query = ""

        Try
            sql_query = "select * from ref_BelmeMex_tech_class"
            fillQry(sql_connection, sql_query, tech_class_dataset, "ref_BelmeMex_sect_test_type")
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' belmemex_as_type_id comes from a left join and is NULL when the asset's type has no reference
    ''' row.
    ''' </summary>
    Private Sub getAssetInfo(sql_connection As SqlConnection, asset_uuid As String, ByRef asset_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim sql_query As String
        sql_query = ""
        Try
            sql_query = "select asset.as_db_site, asset.as_db_id, asset.as_type_code,ref_BelmeMex_asset_type.belmemex_as_type_id from asset left join ref_BelmeMex_asset_type on ref_BelmeMex_asset_type.as_db_site = asset.as_db_site and  ref_BelmeMex_asset_type.as_db_id = asset.as_db_id and  ref_BelmeMex_asset_type.as_type_code = asset.as_type_code where UUID=@asset_uuid"
            fillQry(sql_connection, sql_query, asset_dataset, "asset", textParameter("@asset_uuid", asset_uuid))
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ' Runs on a configured belmemex / segment basis
    ' retrieves to dataset the feasible sections based on belmemex's belmemex_as_type_id
    Private Sub getAssetSections(sql_connection As SqlConnection, belmemex_as_type_id As String, ByRef return_asset_type_dataset As DataSet, Optional ByRef log_string As String = "")
        Dim sql_query As String
        sql_query = ""
        Try
            sql_query = "select * from ref_BelmeMex_as_sect_type where belmemex_as_type_id=" & belmemex_as_type_id
            fillQry(sql_connection, sql_query, return_asset_type_dataset, "ref_BelmeMex_as_sect_type")
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function ExecuteInsertQuery(ByVal sql_connection As SqlConnection,
                                        ByVal table_name As String,
                                        ByVal col_names_array() As String,
                                        ByVal col_type_array() As String,
                                        ByVal col_content_array() As Object) As Boolean
        ' Creating the insert query and sql_command for inserting into the table on sql db
        Dim sql_command As New SqlCommand
        ExecuteInsertQuery = False
        Dim insertion_command As String = "insert into " & table_name & "("
        Dim inserted_cols_str As String = ""
        Try
            ' The command starts with a partial text; CommandText is replaced once the column and
            ' value lists are complete.
            sql_command = New SqlCommand(insertion_command, sql_connection)

            For i = 0 To col_names_array.Length - 1
                insertion_command = insertion_command & col_names_array(i) & ","
                inserted_cols_str &= "@" & col_names_array(i) & ","

                ' Selecting the parameter types based on the given column types
                Select Case col_type_array(i)
                    Case "numeric", "int", "bigint", "smallint", "tinyint", "float", "real", "decimal"
                        sql_command.Parameters.Add("@" & col_names_array(i), SqlDbType.Float).Value = col_content_array(i)
                    Case "character", "char", "nvarchar", "varchar", "time"
                        sql_command.Parameters.Add("@" & col_names_array(i), SqlDbType.NVarChar, 2048).Value = col_content_array(i)
                    Case "guid", "uniqueidentifier"
                        sql_command.Parameters.Add("@" & col_names_array(i), SqlDbType.UniqueIdentifier).Value = New Guid(col_content_array(i).ToString)
                    Case "image", "varbinary"
                        ' Use byte array to save image to sql db
                        Dim img_encoded_val() As Byte = col_content_array(i)
                        sql_command.Parameters.Add("@" & col_names_array(i), SqlDbType.Image, img_encoded_val.Length).Value = img_encoded_val
                End Select
            Next

            ' Both lists end with a comma after the loop, and one character is cut from each
            ' before they are joined.
            insertion_command = insertion_command.Remove(insertion_command.Length - 1, 1)
            inserted_cols_str = inserted_cols_str.Remove(inserted_cols_str.Length - 1, 1)

            insertion_command = insertion_command & ") VALUES (" & inserted_cols_str & ")"
            sql_command.CommandText = insertion_command
            sql_command.ExecuteNonQuery()
            ExecuteInsertQuery = True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes each row of a DataTable back by primary key to the table of the same name. SET covers
    ''' the columns that exist in that table and are not key columns, and WHERE matches every key
    ''' column. Each row runs in its own transaction committed at once, so rows before a failing one
    ''' stay updated. An empty table does nothing; the result is True or an exception.
    ''' </summary>
    Public Function UpdateDatatable(ByVal sql_connection As SqlConnection,
                                    ByVal update_datatable As DataTable,
                                    Optional ByVal data_encoding As String = "") As Boolean

        Dim sql_transaction As Data.SqlClient.SqlTransaction

        Dim sql_command As New SqlCommand
        UpdateDatatable = False
        Dim updating_command As String = ""
        Dim primary_keys_datatable As New DataTable
        Dim table_explicit_structure As New DataTable
        Dim primary_key_check_array() As DataRow
        Dim datatype As String = ""
        Dim clm As DataColumn
        Dim finishedNM As Integer = 1
        Try
            If update_datatable.Rows.Count > 0 Then
                primary_keys_datatable = getTablePrimaryKeys(sql_connection, update_datatable.TableName)
                table_explicit_structure = getTableStructure(sql_connection, update_datatable.TableName)

                updating_command = "update " & update_datatable.TableName & " set "
                For i = 0 To update_datatable.Columns.Count - 1
                    ' Columns unknown to the table's schema are left out of the statement and get
                    ' no parameter.
                    If table_explicit_structure.Select("column_name='" & update_datatable.Columns(i).ColumnName & "'").Length > 0 Then

                        clm = update_datatable.Columns(i)

                        primary_key_check_array =
                                        primary_keys_datatable.Select("primarykeycolumn='" & clm.ColumnName & "'")
                        If primary_key_check_array.Length = 0 Then
                            updating_command &= clm.ColumnName & "=@" & clm.ColumnName
                            ' The separator follows every non-key column except the DataTable's
                            ' last; when key or unknown columns come last the text ends in " , ",
                            ' which is trimmed below.
                            If i < update_datatable.Columns.Count - 1 Then
                                updating_command &= " , "
                            End If
                        End If
                        clm = Nothing
                        Application.DoEvents()
                    End If
                Next
                If updating_command.Trim.EndsWith(",") Then
                    updating_command = updating_command.Remove(updating_command.Length - 2, 2)
                End If
                updating_command &= " where ("
                For k = 0 To primary_keys_datatable.Rows.Count - 1
                    updating_command &= primary_keys_datatable.Rows(k)("primarykeycolumn").ToString() & "= @" & primary_keys_datatable.Rows(k)("primarykeycolumn").ToString
                    If k < primary_keys_datatable.Rows.Count - 1 Then
                        updating_command &= " and "
                    End If
                Next
                updating_command &= ") "
                For Each dr As DataRow In update_datatable.Rows
                    sql_command = New SqlCommand(updating_command, sql_connection)
                    ' BeginTransaction needs the connection already open.
                    sql_transaction = sql_connection.BeginTransaction
                    For Each Col As DataColumn In update_datatable.Columns
                        primary_key_check_array =
                                        primary_keys_datatable.Select("primarykeycolumn='" & Col.ColumnName & "'")
                        If primary_key_check_array.Length > 0 Then
                            sql_command.Parameters.AddWithValue("@" & Col.ColumnName, dr(Col.ColumnName))
                        Else
                            ' Selecting the parameter types based on the column's data type
                            Dim data_column_type() As DataRow = table_explicit_structure.Select("column_name='" & Col.ColumnName & "'")
                            If data_column_type.Length > 0 Then
                                If dr(Col.ColumnName) IsNot DBNull.Value Then
                                    ' The text "null", in any letter case, is stored as SQL NULL.
                                    If dr(Col.ColumnName).ToString.ToLower = "null" Then
                                        dr(Col.ColumnName) = DBNull.Value
                                    End If
                                End If
                                ' The schema query returns DATA_TYPE, but DataTable column lookup
                                ' falls back to a case-insensitive match, so "data_type" finds it;
                                ' primarykeycolumn is read the same way.
                                datatype = data_column_type(0)("data_type").ToString
                                Select Case datatype
                                    Case "numeric", "int", "bigint", "smallint", "tinyint", "float", "real", "decimal"
                                        If dr(Col.ColumnName) Is DBNull.Value Then
                                            sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Float).Value = DBNull.Value
                                        Else
                                            ' An empty numeric value is written as NULL: ""
                                            ' becomes NULL while "12.5" goes as Float 12.5.
                                            If dr(Col.ColumnName).ToString.Length = 0 Then
                                                sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Float).Value = DBNull.Value
                                            Else
                                                sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Float).Value = dr(Col.ColumnName)
                                            End If
                                        End If
                                    Case "character", "char", "nvarchar", "varchar", "time"
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.NVarChar, 2048).Value = dr(Col.ColumnName)
                                    Case "guid", "uniqueidentifier"
                                        If dr(Col.ColumnName) Is DBNull.Value Then
                                            sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.UniqueIdentifier).Value = DBNull.Value
                                        Else
                                            If dr(Col.ColumnName).ToString.Length = 0 Then
                                                sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.UniqueIdentifier).Value = DBNull.Value
                                            Else
                                                sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.UniqueIdentifier).Value = New Guid(dr(Col.ColumnName).ToString)
                                            End If
                                        End If
                                    Case "image", "varbinary"
                                        Dim message As Byte()
                                        If TypeOf dr(Col.ColumnName) Is Byte() Then
                                            message = dr(Col.ColumnName)
                                        ElseIf TypeOf dr(Col.ColumnName) Is String Then
                                            Dim msg_str As String = dr(Col.ColumnName)
                                            msg_str = msg_str.Replace("&lt;", "<").Replace("&gt;", ">")
                                            ' A string is unescaped for &lt; and &gt; and encoded
                                            ' as ASCII only when data_encoding is "ascii",
                                            ' otherwise as Unicode at two bytes per character.
                                            Select Case data_encoding.ToLower
                                                Case "ascii"
                                                    message = System.Text.Encoding.ASCII.GetBytes(msg_str)
                                                Case Else
                                                    message = System.Text.Encoding.Unicode.GetBytes(msg_str)
                                            End Select
                                        End If
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Image, message.Length).Value = message
                                    Case Else
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.NVarChar, 2048).Value = dr(Col.ColumnName)
                                End Select
                            End If
                        End If
                        Application.DoEvents()
                    Next
                    sql_command.CommandText = updating_command
                    sql_command.Transaction = sql_transaction
                    sql_command.ExecuteNonQuery()
                    sql_transaction.Commit()
                    Application.DoEvents()
                    finishedNM += 1
                Next
            End If
            UpdateDatatable = True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function DeleteDatatable(ByVal sql_connection As SqlConnection,
                                    ByVal delete_datatable As DataTable) As Boolean

        Dim sql_transaction As Data.SqlClient.SqlTransaction

        Dim sql_command As New SqlCommand
        DeleteDatatable = False
        Dim deleting_command As String = ""
        Dim primary_keys_datatable As New DataTable
        Try
            If delete_datatable.Rows.Count > 0 Then
                primary_keys_datatable = getTablePrimaryKeys(sql_connection, delete_datatable.TableName)

                For Each dr As DataRow In delete_datatable.Rows
                    ' The command is created with the previous row's text; its text and parameters
                    ' are both rebuilt for this row before it runs.
                    sql_command = New SqlCommand(deleting_command, sql_connection)
                    sql_transaction = sql_connection.BeginTransaction

                    deleting_command = "delete from " & delete_datatable.TableName & " where ("
                    For k = 0 To primary_keys_datatable.Rows.Count - 1
                        Dim pk_col_name As String = primary_keys_datatable.Rows(k)("primarykeycolumn").ToString()
                        deleting_command &= pk_col_name & "= @pk" & k
                        sql_command.Parameters.AddWithValue("@pk" & k, dr(pk_col_name).ToString)
                        If k < primary_keys_datatable.Rows.Count - 1 Then
                            deleting_command &= " and "
                        End If
                        Application.DoEvents()
                    Next
                    deleting_command &= ") "

                    sql_command.CommandText = deleting_command
                    sql_command.Transaction = sql_transaction
                    sql_command.ExecuteNonQuery()
                    sql_transaction.Commit()
                    Application.DoEvents()
                Next
                Application.DoEvents()
            End If
            DeleteDatatable = True
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Inserts each row of a DataTable into the table of the same name, using only columns the
    ''' table's schema lists, with parameter types chosen from that schema as in UpdateDatatable.
    ''' The column and parameter lists are built once; each row gets fresh parameters and its own
    ''' committed transaction. On failure the message is extended with the quoted values of the row
    ''' being inserted.
    ''' </summary>
    Public Function InsertDatatable(ByVal sql_connection As SqlConnection,
                                    ByVal insert_datatable As DataTable,
                                    Optional ByVal data_encoding As String = "") As Boolean

        Dim sql_transaction As Data.SqlClient.SqlTransaction

        Dim sql_command As New SqlCommand
        InsertDatatable = False
        Dim inserting_command As String = ""
        Dim inserting_initial_command As String = ""
        Dim updating_values_command As String = ""
        Dim inserted_value_command As String = ""
        Dim table_explicit_structure As New DataTable
        Dim datatype As String = ""
        Dim finishedNM As Integer = 1
        Dim message_pass As String = ""
        Try
            If insert_datatable.Rows.Count > 0 Then
                table_explicit_structure = getTableStructure(sql_connection, insert_datatable.TableName)

                inserting_initial_command = "insert into " & insert_datatable.TableName & "("
                inserted_value_command = ""
                For Each Col As DataColumn In insert_datatable.Columns
                    If table_explicit_structure.Select("column_name='" & Col.ColumnName & "'").Length > 0 Then
                        inserting_initial_command &= Col.ColumnName & ","
                        inserted_value_command &= "@" & Col.ColumnName & ","
                    End If
                    Application.DoEvents()
                Next

                For Each dr As DataRow In insert_datatable.Rows
                    sql_command = New SqlCommand(inserting_command, sql_connection)
                    sql_transaction = sql_connection.BeginTransaction

                    message_pass = ""
                    For Each Col As DataColumn In insert_datatable.Columns
                        ' Selecting the parameter types based on the column's data type
                        Dim data_column_type() As DataRow = table_explicit_structure.Select("column_name='" & Col.ColumnName & "'")
                        If data_column_type.Length > 0 Then
                            Try
                                ' The row's values are gathered as text only for the error
                                ' message.
                                message_pass &= "'" & dr(Col.ColumnName).ToString & "',"
                            Catch ex As Exception
                            End Try
                            datatype = data_column_type(0)("data_type").ToString
                            Select Case datatype
                                Case "numeric", "int", "bigint", "smallint", "tinyint", "float", "real", "decimal"
                                    If dr(Col.ColumnName) Is DBNull.Value Then
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Float).Value = DBNull.Value
                                    Else
                                        If dr(Col.ColumnName).ToString.Length = 0 Then
                                            sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Float).Value = DBNull.Value
                                        Else
                                            sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Float).Value = dr(Col.ColumnName)
                                        End If
                                    End If
                                Case "character", "char", "nvarchar", "varchar", "time"
                                    sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.NVarChar, 2048).Value = dr(Col.ColumnName)
                                Case "guid", "uniqueidentifier"
                                    If dr(Col.ColumnName) Is DBNull.Value Then
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.UniqueIdentifier).Value = DBNull.Value
                                    Else
                                        If dr(Col.ColumnName).ToString.Length = 0 Then
                                            sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.UniqueIdentifier).Value = DBNull.Value
                                        Else
                                            sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.UniqueIdentifier).Value = New Guid(dr(Col.ColumnName).ToString)
                                        End If
                                    End If
                                Case "image", "varbinary"
                                    ' Use byte array to save image to sql db
                                    Dim message As Byte() = Nothing
                                    If TypeOf dr(Col.ColumnName) Is Byte() Then
                                        message = dr(Col.ColumnName)
                                    ElseIf TypeOf dr(Col.ColumnName) Is String Then
                                        Dim msg_str As String = dr(Col.ColumnName)
                                        msg_str = msg_str.Replace("&lt;", "<").Replace("&gt;", ">")
                                        Select Case data_encoding.ToLower
                                            Case "ascii"
                                                message = System.Text.Encoding.ASCII.GetBytes(msg_str)
                                            Case Else
                                                message = System.Text.Encoding.Unicode.GetBytes(msg_str)
                                        End Select
                                    End If
                                    ' A null image value matches neither Byte() nor String and is
                                    ' written as NULL.
                                    If message Is Nothing Then
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Image).Value = DBNull.Value
                                    Else
                                        sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.Image, message.Length).Value = message
                                    End If
                                Case Else
                                    sql_command.Parameters.Add("@" & Col.ColumnName, SqlDbType.NVarChar, 2048).Value = dr(Col.ColumnName)
                            End Select
                            Application.DoEvents()
                        End If
                    Next
                    ' The one-time lists end with a comma; the trimmed copies are rebuilt for each
                    ' row.
                    inserting_command = inserting_initial_command.Remove(inserting_initial_command.Length - 1, 1)
                    updating_values_command = inserted_value_command.Remove(inserted_value_command.Length - 1, 1)
                    inserting_command &= ") VALUES (" & updating_values_command & ")"
                    Application.DoEvents()
                    sql_command.CommandText = inserting_command
                    sql_command.Transaction = sql_transaction
                    sql_command.ExecuteNonQuery()
                    sql_transaction.Commit()
                    inserting_command = ""
                    Application.DoEvents()
                    finishedNM += 1
                Next
            End If
            InsertDatatable = True
        Catch ex As Exception
            Dim str As String = ex.Message & NewLine & message_pass
            ' The new exception carries only the text; the original exception's type and stack
            ' trace are not kept.
            Throw New Exception(str)
        End Try
    End Function

    ' With a pre-existing connection to the database and the table_name which is fed in function parameters then the structure of that table is returned to the user as a datatable
    Function getTableStructure(sql_connection As SqlConnection, table_name As String) As DataTable
        Dim sql_commandString As String = "SELECT column_name, DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @table_name"
        Dim table_structure As New DataSet

        Try
            fillQry(sql_connection, sql_commandString, table_structure, table_name, textParameter("@table_name", table_name))
        Catch ex As Exception

        End Try

        ' The result is filled under table_name, so this lookup finds it; a failed query leaves no
        ' such table and Nothing is returned.
        Return table_structure.Tables(table_name)
    End Function

    ' Returns the primary key columns of the table in key order
    Function getTablePrimaryKeys(sql_connection As SqlConnection, table_name As String) As DataTable
        Dim sql_commandString As String = "SELECT KU.table_name as TABLENAME,column_name as PRIMARYKEYCOLUMN,KU.ORDINAL_POSITION FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS AS TC INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE AS KU ON TC.CONSTRAINT_TYPE = 'PRIMARY KEY' AND TC.CONSTRAINT_NAME = KU.CONSTRAINT_NAME AND KU.table_name = @table_name ORDER BY  KU.ORDINAL_POSITION"
        Dim primary_key_info As New DataSet

        Try
            fillQry(sql_connection, sql_commandString, primary_key_info, table_name, textParameter("@table_name", table_name))
        Catch ex As Exception

        End Try

        ' Same lookup as in getTableStructure; Nothing is returned when the key query fails.
        Return primary_key_info.Tables(table_name)
    End Function

    ''' <summary>
    ''' Values are sent typed as NVarChar, and Nothing becomes an empty string.
    ''' </summary>
    Private Function textParameter(parameter_name As String, parameter_value As String) As SqlParameter
        Dim text_parameter As New SqlParameter(parameter_name, SqlDbType.NVarChar)
        text_parameter.Value = If(parameter_value, "")
        Return text_parameter
    End Function

    ''' <summary>
    ''' Replaces the caller's DataSet through ByRef with a new one filled under table_name. Any
    ''' error is discarded, so a failed query leaves a DataSet without tables. A SqlParameter can
    ''' belong to only one command, which is why callers create fresh parameters with textParameter
    ''' for each call.
    ''' </summary>
    Private Sub fillQry(sql_connection As SqlConnection, select_query As String, ByRef return_dataset As DataSet, table_name As String, ParamArray query_parameters() As SqlParameter)
        Dim sql_sel_command As New SqlCommand
        Dim sql_dataadapter_return As New SqlDataAdapter
        Try
            return_dataset = New DataSet
            sql_sel_command.CommandText = select_query
            sql_sel_command.Connection = sql_connection
            sql_sel_command.Parameters.AddRange(query_parameters)
            sql_dataadapter_return.SelectCommand = sql_sel_command
            sql_dataadapter_return.Fill(return_dataset, table_name)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Failures are passed on to the caller.
    ''' </summary>
    Private Sub execNonQry(sql_connection As SqlConnection, non_query_command As String, ParamArray query_parameters() As SqlParameter)
        Try
            ' Runs on the caller's open connection with no transaction, so each statement takes
            ' effect on its own.
            Dim sql_non_qry_command As New SqlCommand
            sql_non_qry_command.Connection = sql_connection
            sql_non_qry_command.CommandText = non_query_command
            sql_non_qry_command.Parameters.AddRange(query_parameters)
            sql_non_qry_command.ExecuteNonQuery()
        Catch ex As Exception
            ' An error means that the command didn't run properly
            Throw ex
        End Try
    End Sub

End Class
End Namespace

' Imports one exported asset from XML files in the temporary folder, either merging it into an
' asset that already exists or creating it fresh inside a destination folder segment.
' importAssetFromDirectory reads the asset file and decides whether the file identifies the asset
' by a numeric asset ID or by a UUID. It then looks the asset up locally and picks the merge path
' or the new-asset path. The new-asset path runs ImportAsset, ImportAlarmReg, ImportTest,
' insertAssetOnSegment and a catch-up routine in that order, and all of them share one session
' timestamp. addSpecialCasePDPRequiredFields fills or derives data rows for particular asset type
' codes, adding missing rows through addNewAssetNumCharRow.
Imports System.IO
Imports belmemex.util
Partial Public Class clsImportExport

    ''' <summary>
    ''' segment_site and segment_uuid name the destination folder, but on the merge path they are
    ''' replaced by the folder the existing asset already sits in. Any exception escaping the outer
    ''' Try reaches the final Catch, which runs cleanUpFailedImport for the asset UUID known at that
    ''' moment.
    ''' </summary>
    Private Sub importAssetFromDirectory(segment_site As String, segment_uuid As String, file_path As String, ByRef progress_bar_container As FormImportExportProgress, Optional show_messages As Boolean = True, Optional ByRef import_logging As clsLogging = Nothing)
        Dim asset_org_site As String = ""
        Dim asset_id As Integer
        Dim asset_guid As String = ""
        Dim as_db_Site = ""
        Dim as_db_id, as_type_code, lc_active_session_id As Integer
        Dim import_ds As New DataSet
        Dim import_assetdt As New DataTable
        Dim existing_asset_key As Integer
        Dim asset_manager As Object = _ui.getComponentRef("AssetManager")
        Dim session_start_date As String
        ' One UTC timestamp with a nine-digit fractional suffix is built once. It is reused for
        ' the audit fields, the alarm and test imports and the segment insertion, so every row
        ' written by this import carries the same session start.
        session_start_date = General.convertTestDateTime(Now.ToUniversalTime, 0) & ".000000000"
        Dim used_belmemex_numbering As Boolean = False

        Try
            ' The schema is read before the data so that the column types come from the .pdd file
            ' rather than being inferred by ReadXml.
            import_ds.ReadXmlSchema(BuildTempPath("Export_Asset.pdd"))
            import_ds.ReadXml(BuildTempPath("Export_Asset.pdx"))
            'populate the lc fields
            SetUpdateAuditInfo(_ui.activeselection.site.site_code, session_start_date, import_ds)
            ''get local info about asset
            used_belmemex_numbering = Not import_ds.Tables("asset").Columns.Contains("UUID")

            ' Only the first asset row is read, so the file is expected to describe a single
            ' asset. asset_id stays 0 when the file holds DBNull there.
            With import_ds.Tables("asset").Rows(0)
                asset_org_site = .Item("asset_org_site")
                If Not .Item("asset_id") Is DBNull.Value Then
                    asset_id = .Item("asset_id")
                End If
                as_db_Site = .Item("as_db_site")
                as_db_id = .Item("as_db_id")
                as_type_code = .Item("as_type_code")
                lc_active_session_id = .Item("lc_active_session_id")
            End With
            'check if the file uses asset IDs or UUIDs
            If used_belmemex_numbering Then
                If Not import_logging Is Nothing Then
                    import_logging.add("Version uses asset_ID")
                End If
                ' A fresh GUID is prepared in case the asset turns out to be new. If the ID lookup
                ' reports a stored UUID, that UUID replaces the fresh one and the flag is cleared,
                ' so later lookups go by UUID.
                asset_guid = getNewGuidAsString()
                Dim import_asset_uuid As String = ""
                ' The lookup result becomes existing_asset_key. import_asset_uuid is checked
                ' afterwards, and any non-blank value there is treated as the stored UUID of the
                ' matching asset.
                existing_asset_key = _pdo.getAssetCountUsingAssetID(asset_org_site, asset_id, import_asset_uuid)
                If import_asset_uuid.Trim() <> "" Then
                    If Not import_logging Is Nothing Then
                        import_logging.add("Asset already exists in Database")
                    End If
                    asset_guid = import_asset_uuid
                    used_belmemex_numbering = False
                End If
            Else
                If Not import_logging Is Nothing Then
                    import_logging.add("Version uses GUID")
                End If
                asset_guid = import_ds.Tables("asset").Rows(0).Item("UUID").ToString()
                ' For UUID-based files the existence count comes back through the last argument of
                ' getAssetsList.
                _pdo.getAssetsList("", asset_guid, True, existing_asset_key)
            End If
            ' A key above zero means the asset already exists and leads to the merge path. Zero or
            ' less leads to a full new import.
            If existing_asset_key > 0 Then
                Dim g_site_user_tag_ident As String = ""
                Dim g_Segment_user_tag_ident = ""
                Dim g_asset_user_tag_ident = ""
                Dim g_already_exists_msg As String = ""
                Dim g_run_merge_file As Boolean = True

                Try
                    Dim ds_asset2 As DataSet
                    If used_belmemex_numbering Then
                        ds_asset2 = _pdo.getSegmentByAsListUsingAssetID(, asset_org_site, asset_id)
                    Else
                        ds_asset2 = _pdo.getSegmentByAsList(, asset_org_site, asset_guid)
                    End If
                    ' A matching row supplies the stored UUID, the tags shown in the prompt, and
                    ' the segment the asset already lives in. If there is no row, the asset exists
                    ' but belongs to no folder, so merging is not offered.
                    If ds_asset2.Tables(0).Rows.Count > 0 Then
                        asset_guid = ds_asset2.Tables(0).Rows(0).Item("asset_UUID").ToString
                        ' The site tag can be DBNull, in which case it stays blank in the message;
                        ' the segment and asset tags are read without that check.
                        If Not ds_asset2.Tables(0).Rows(0).Item("site_user_tag_ident") Is DBNull.Value Then
                            g_site_user_tag_ident = ds_asset2.Tables(0).Rows(0).Item("site_user_tag_ident")
                        End If
                        g_Segment_user_tag_ident = ds_asset2.Tables(0).Rows(0).Item("segment_user_tag_ident")
                        g_asset_user_tag_ident = ds_asset2.Tables(0).Rows(0).Item("asset_user_tag_ident")
                        g_already_exists_msg = MultiLang.TranslateFormat("Asset '{0}' already exists within the database {1}", g_asset_user_tag_ident, Environment.NewLine)
                        g_already_exists_msg &= MultiLang.TranslateFormat("at site '{0}' in folder '{1}'.{2}Do you want to merge this file with the existing asset?", g_site_user_tag_ident, g_Segment_user_tag_ident, Environment.NewLine)
                        segment_site = ds_asset2.Tables(0).Rows(0).Item("segment_site")
                        segment_uuid = ds_asset2.Tables(0).Rows(0).Item("segment_uuid").ToString

                    Else
                        g_run_merge_file = False
                        g_already_exists_msg = MultiLang.TranslateFormat("This asset already exists within the database but is not in any folder.{0}Please contact BelmeMex Tech support", Environment.NewLine)
                    End If


                Catch ex As Exception
                    ' A failed lookup is reported through the message box below instead of
                    ' propagating, so the outer Catch and its cleanup do not run for it.
                    If Not import_logging Is Nothing Then
                        import_logging.add("An error occurred while trying to get the asset information", clsLogging.logType.EXCEPTION, ex)
                    End If
                    g_already_exists_msg = MultiLang.Translate("An error occurred while trying to get the asset information - " & ex.Message)
                    g_run_merge_file = False

                End Try

                ' Only a Yes answer proceeds. The UI is first switched to the existing asset and
                ' only then is the merge run, while a No answer ends the import with nothing
                ' written.
                If g_run_merge_file Then
                    If MessageBox.Show(g_already_exists_msg,
                                       MultiLang.Translate("Asset Already Exists"),
                                       MessageBoxButtons.YesNo,
                                       MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then


                        If Not import_logging Is Nothing Then
                            import_logging.add("Importing missing tests")
                        End If

                        'Update the segment fo the UI
                        Dim fromToFolder As New methodInterfaceObjects.SegmentAndAssetInfo
                        fromToFolder.AssetOrgSite = asset_org_site
                        fromToFolder.AssetUUID = asset_guid
                        fromToFolder.SegmentSite = segment_site
                        fromToFolder.SegmentUUID = segment_uuid
                        fromToFolder.updateSelections = True
                        ' asset_manager is typed as Object, so these three calls are late-bound
                        ' and the method names are resolved only at run time; the same reload,
                        ' selection, change order is used again after a new import.
                        asset_manager.methodInterface("ReloadFolderAndDisplayAsset", fromToFolder)
                        asset_manager.methodInterface("updateAssetActiveSelections", fromToFolder)
                        asset_manager.methodInterface("AssetChange", fromToFolder)

                        ' Merging works from file_path directly rather than from the extracted
                        ' temporary files read above.
                        belmemexSingleAssetImportMerge(asset_org_site, asset_guid, file_path, progress_bar_container, import_logging)
                    End If
                Else
                    MessageBox.Show(g_already_exists_msg,
                                    MultiLang.Translate("Single Asset Import Cancelled"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                End If


            Else


                Dim missing_fields As New List(Of missingNumCharEntry)
                Dim update_fields As New DataSet
                Dim import_check_results As Boolean = False
                Dim continue_with_merge As Boolean = True
                ' The check reports success as a Boolean and uses update_fields and missing_fields
                ' for the dialog or the message below.
                import_check_results = checkPDPAgainstRequiredFields(import_ds, update_fields, missing_fields, Nothing, Nothing)
                If Not import_check_results Then
                    ' Under the enterprise override the user may complete the missing fields in a
                    ' dialog, and only Cancel stops the import. Otherwise the missing fields are
                    ' listed and the import stops.
                    If enterpriseOverride.isIDAEnterpriseOverride(_ui.licensing.EnterpriseID) Then
                        Dim missingFieldsDialog As New FrmMissingNamePlateInfo(import_ds, update_fields, missing_fields)
                        If missingFieldsDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                            continue_with_merge = False
                        Else
                            continue_with_merge = True
                        End If
                        missingFieldsDialog.Dispose()
                    Else
                        ' Each missing field adds a " - name" line. For two fields A and B the
                        ' text becomes a newline, " - A", a newline, " - B" and a newline.
                        Dim fields As String = Environment.NewLine
                        For Each f As missingNumCharEntry In missing_fields
                            fields &= " - " & f.field_name & Environment.NewLine
                        Next

                        If Not import_logging Is Nothing Then
                            import_logging.add("The PDP file is missing required fields: " & fields)
                        End If
                        If show_messages = True Then MessageBox.Show(MultiLang.Translate("The PDP file is missing required fields: ") &
                                                             fields &
                                                            MultiLang.Translate("Please check the file and try again later"),
                                                                 MultiLang.Translate("Single Asset Import"),
                                                             MessageBoxButtons.OK,
                                                             MessageBoxIcon.Information)
                        If show_messages = True Then progress_bar_container.Hide()
                        continue_with_merge = False
                    End If

                End If
                If continue_with_merge Then
                    ' The type id in the first row of this lookup is what the destination segment
                    ' is checked against.
                    Dim ds_belmemex_asset_type As DataSet = _pdo.getBelmeMexAssetTypesInfo(as_db_Site, as_db_id, as_type_code, False, existing_asset_key)
                    Dim why As String = ""
                    ' When the asset type is not allowed in the chosen segment, why holds the
                    ' reason shown to the user. The sub then exits before anything has been
                    ' written, so no cleanup is needed.
                    If Not General.canAssetBeTransferredToSegment(_pdo, segment_uuid, ds_belmemex_asset_type.Tables(0).Rows(0)("belmemex_as_type_id").ToString, Nothing, True, why) Then
                        MessageBox.Show(MultiLang.TranslateFormat("{1}{0}Please select another destination", Environment.NewLine, why), MultiLang.Translate("Existing Asset"), MessageBoxButtons.OK)
                        Exit Sub
                    End If
                    ' Test files are numbered from 1, and the loop stops at the first missing
                    ' number. With Export_Test_1 to Export_Test_3 present, max_test_file ends as
                    ' 4, one past the last file, and the progress maximum becomes 22.
                    Dim max_test_file As Integer = 1
                    Do While File.Exists(BuildTempPath("Export_Test_" & max_test_file & ".pdx"))
                        max_test_file += 1
                    Loop
                    progress_bar_container.ProgressBar.Maximum = max_test_file + 18
                    Dim test_lookup_table_ref As DataSet = getTestLocUpdateRef(import_logging)

                    ' The same import_assetdt instance is handed to ImportAsset, the alarm import
                    ' and the test import.
                    ImportAsset(asset_guid, import_assetdt, progress_bar_container, test_lookup_table_ref, show_messages, import_logging)
                    ' The -1 starting value means alarm registrations are imported only when the
                    ' lookup explicitly reports zero existing alarms.
                    Dim existing_alarms As Integer = -1
                    _pdo.getSpaAlarmReg(asset_org_site, asset_guid, , , True, existing_alarms)


                    If existing_alarms = 0 Then
                        ImportAlarmReg(asset_org_site, asset_guid, session_start_date, import_assetdt, progress_bar_container, import_logging)
                    End If
                    ImportTest(asset_org_site, asset_guid, session_start_date, max_test_file, import_assetdt, progress_bar_container, import_logging, test_lookup_table_ref)
                    ' The asset is attached to the segment only after its data, alarms and tests
                    ' are in, using the session id taken from the file.
                    insertAssetOnSegment(segment_site, segment_uuid, asset_org_site, asset_guid, lc_active_session_id, session_start_date)
                    ' A failed catch-up is turned into an exception so that the outer Catch
                    ' removes the partially imported asset.
                    If Not runAssetByAssetCatchUp(asset_org_site, asset_guid) Then
                        Throw New Exception("Catch up routine Failed")
                    End If

                    ' The temporary folder is cleared only on this success path.
                    FilesControl.ClearFolder(TempDir, False)
                    progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Maximum
                    progress_bar_container.lblMessage.Text = MultiLang.Translate("Complete!")
                    ' DoEvents lets the "Complete!" text paint before the one-second pause, so the
                    ' user can see it before the window hides.
                    Application.DoEvents()
                    pause(1000)
                    If show_messages = True Then progress_bar_container.Hide()

                    Dim fromToFolder As New methodInterfaceObjects.SegmentAndAssetInfo
                    fromToFolder.AssetOrgSite = asset_org_site
                    fromToFolder.AssetUUID = asset_guid
                    fromToFolder.SegmentSite = segment_site
                    fromToFolder.SegmentUUID = segment_uuid
                    fromToFolder.updateSelections = True
                    asset_manager.methodInterface("ReloadFolderAndDisplayAsset", fromToFolder)
                    asset_manager.methodInterface("updateAssetActiveSelections", fromToFolder)
                    asset_manager.methodInterface("AssetChange", fromToFolder)

                    ' The log is marked completed only here, after every stage has succeeded.
                    If Not import_logging Is Nothing Then
                        import_logging.add("Single Asset Import has completed successfully")
                        import_logging.completed = True
                    End If

                    If show_messages = True Then MessageBox.Show(
                        MultiLang.Translate("Single Asset Import has completed successfully!"),
                        MultiLang.Translate("Single Asset Import"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Cleanup uses whichever UUID asset_guid held when the failure happened, which is
            ' either the freshly generated GUID, the one read from the file, or a stored UUID.
            cleanUpFailedImport(asset_org_site, asset_guid)
            Debug.DisplayError(ex, "")
            If show_messages = True Then
                MessageBox.Show(MultiLang.Translate("Unexpected problems while importing. Please try again."),
                                MultiLang.Translate("Single Asset Import"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                progress_bar_container.Hide()
            End If
            If Not import_logging Is Nothing Then
                import_logging.add("Unexpected problems while importing", clsLogging.logType.EXCEPTION, ex)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Patches an import dataset in place so that some required values are present. An empty row 16
    ''' takes its value from row 123. Types 738 and 2 get character row 14, defaulting to 0. Types
    ''' 509, 483, 738 and 2 get numeric rows 20 and 21, defaulting from rows 9 and 6. Any error is
    ''' displayed and swallowed, leaving whatever changes were already made.
    ''' </summary>
    Public Sub addSpecialCasePDPRequiredFields(ByVal import_asset_dataset As System.Data.DataSet, ByVal asset_uuid As String)
        Dim rotor_qty As Integer = 16
        Dim destump_eng As Integer = 14
        Try
            ' The filter is built as "an_type_code=16", and only the first matching row is ever
            ' used.
            Dim data_rows() As DataRow = import_asset_dataset.Tables("asset_num_data").Select("an_type_code=" & rotor_qty)
            If data_rows.Length > 0 Then
                If data_rows(0).Item("data_value") Is DBNull.Value Then
                    ' The copy happens only when row 16 exists with a null value and row 123
                    ' exists with a non-null value.
                    Dim other_rotor_qty() As DataRow = import_asset_dataset.Tables("asset_num_data").Select("an_type_code=123")
                    If other_rotor_qty.Length > 0 Then
                        If Not other_rotor_qty(0).Item("data_value") Is DBNull.Value Then
                            data_rows(0).Item("data_value") = other_rotor_qty(0).Item("data_value")
                        End If
                    End If
                End If
            End If

            Dim as_type_code As Integer = import_asset_dataset.Tables("asset").Rows(0).Item("as_type_code")
            If (as_type_code = 738) Or (as_type_code = 2) Then
                data_rows = import_asset_dataset.Tables("asset_chr_data").Select("ac_type_code=" & destump_eng)
                If data_rows.Length = 0 Then
                    ' A missing row is created with data value "0" and unit code "241"; an
                    ' existing row that is null is set to 0 instead.
                    addNewAssetNumCharRow(import_asset_dataset.Tables("asset_chr_data"), asset_uuid, import_asset_dataset.Tables("asset"), destump_eng, "0", "241")

                Else
                    If data_rows(0).Item("data_value") Is DBNull.Value Then
                        data_rows(0).Item("data_value") = 0
                    End If
                End If
            End If

            If (as_type_code = 509) Or (as_type_code = 483) Or (as_type_code = 738) Or (as_type_code = 2) Then
                Dim gear_case_rated_torque As Integer = 20
                Dim orignal_value As String = "0"
                ' The value of row 9 becomes the default for row 20.
                data_rows = import_asset_dataset.Tables("asset_num_data").Select("an_type_code=9")
                ' If there is no row 9, indexing the empty array throws, and the value falls back
                ' to "0".
                Try
                    orignal_value = data_rows(0).Item("data_value").ToString()

                Catch ex As Exception
                    orignal_value = "0"
                End Try

                ' Row 20 is added with the row 9 value and unit code "243" when absent, or filled
                ' when present but null; a non-null value is left unchanged.
                data_rows = import_asset_dataset.Tables("asset_num_data").Select("an_type_code=" & gear_case_rated_torque)
                If data_rows.Length = 0 Then
                    addNewAssetNumCharRow(import_asset_dataset.Tables("asset_num_data"), asset_uuid, import_asset_dataset.Tables("asset"), gear_case_rated_torque, orignal_value, "243")
                Else
                    If data_rows(0).Item("data_value") Is DBNull.Value Then
                        data_rows(0).Item("data_value") = orignal_value
                    End If
                End If

                ' The same pattern repeats for row 21, defaulting from row 6 with unit code "176".
                data_rows = import_asset_dataset.Tables("asset_num_data").Select("an_type_code=6")
                Try
                    orignal_value = data_rows(0).Item("data_value").ToString()
                Catch ex As Exception
                    orignal_value = "0"
                End Try


                gear_case_rated_torque = 21
                data_rows = import_asset_dataset.Tables("asset_num_data").Select("an_type_code=" & gear_case_rated_torque)
                If data_rows.Length = 0 Then
                    addNewAssetNumCharRow(import_asset_dataset.Tables("asset_num_data"), asset_uuid, import_asset_dataset.Tables("asset"), gear_case_rated_torque, orignal_value, "176")
                Else
                    If data_rows(0).Item("data_value") Is DBNull.Value Then
                        data_rows(0).Item("data_value") = orignal_value
                    End If
                End If

            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try
    End Sub

    ''' <summary>
    ''' Builds and appends one data row to either the numeric or the character table. The table name
    ''' chooses the "an_" or "ac_" column prefix, so for asset_chr_data the type code is written to
    ''' ac_type_code. The org site, update time and update site are copied from the table's first
    ''' existing row, so the table must already hold at least one row.
    ''' </summary>
    Private Sub addNewAssetNumCharRow(ByRef incoming_datatable As DataTable, ByVal asset_uuid As String, ByVal asset_table As DataTable, ByVal anc_type_code_column_value As String, ByVal anc_type_code_data_value As String, ByVal eu_type_code As String)

        Dim anc_db_site As String = "an_db_site"
        Dim anc_db_id As String = "an_db_id"
        Dim anc_type_code As String = "an_type_code"

        If incoming_datatable.TableName = "asset_chr_data" Then
            anc_db_site = "ac_db_site"
            anc_db_id = "ac_db_id"
            anc_type_code = "ac_type_code"
        End If

        Dim drow As DataRow = incoming_datatable.NewRow()
        drow.Item("asset_org_site") = incoming_datatable.Rows(0).Item("asset_org_site")
        ' These two site fields are fixed literals and are not derived from the import.
        drow.Item(anc_db_site) = "000003F0066FD34F"
        drow.Item(anc_db_id) = 0
        drow.Item(anc_type_code) = anc_type_code_column_value
        drow.Item("eu_db_site") = "0000000000000000"
        drow.Item("eu_db_id") = 0
        drow.Item("eu_type_code") = eu_type_code
        drow.Item("data_value") = anc_type_code_data_value
        drow.Item("gmt_last_updated") = incoming_datatable.Rows(0).Item("gmt_last_updated")
        drow.Item("last_upd_db_site") = incoming_datatable.Rows(0).Item("last_upd_db_site")
        drow.Item("last_upd_db_id") = 0
        drow.Item("rstat_type_code") = 1
        drow.Item("lc_IsPending") = 0

        ' asset_id is copied only when both tables carry the column and the asset's value is not
        ' null; UUID-based files simply leave it unset.
        If asset_table.Columns.Contains("asset_id") And incoming_datatable.Columns.Contains("asset_id") Then
            If Not asset_table.Rows(0).Item("asset_id") Is DBNull.Value Then
                drow.Item("asset_id") = asset_table.Rows(0).Item("asset_id")
            End If
        End If

        If incoming_datatable.Columns.Contains("asset_UUID") Then
            drow.Item("asset_UUID") = asset_uuid
        End If

        ' Tables with a UUID column give each added row its own new GUID, distinct from the asset
        ' UUID.
        If incoming_datatable.Columns.Contains("UUID") Then
            drow.Item("UUID") = getNewGuidAsString()
        End If

        incoming_datatable.Rows.Add(drow)
    End Sub


End Class

Imports System.IO
Imports belmemex.util

''' <summary>
''' The asset package export, and the steps of the asset package import that write the package's tables to the database: the enterprise, site and
''' controller rows the database lacks, the asset's messages and tests, and the catch-up run on the imported asset.
''' </summary>
Partial Public Class clsImportExport

    ''' <summary>
    ''' Writes the asset package (.pdp) that the import reads: the asset's tables, its alarm register, its messages, the
    ''' agents, sites and enterprise they name, the probes of its tests and each test the PDP export settings let
    ''' through, each as its schema (.pdd) and data (.pdx) in the temp folder with the version header, zipped into
    ''' file_path. show_messages: a single export (the user is told at the end); the multi-asset export runs on without.
    ''' </summary>
    Public Function belmemexSingleAssetExport(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal file_path As String, ByRef progress_bar_container As FormImportExportProgress, ByVal show_messages As Boolean) As Boolean
        Dim display As New DisplayHandler(progress_bar_container)
        progress_bar_container.Text = MultiLang.Translate("Single Asset Export - In Progress")
        FilesControl.ClearFolder(TempDir, False)
        _currentExportSize = 0
        Try
            Dim test_list As DataSet = _pdo.getTestEventsByAssetListForPDPExport(asset_uuid, _testFilterTechClass, _testFilterBaseLineOptions, _testFilterTestIDs, _testFilterGetTopTests, _testFilterTestOrigin)
            progress_bar_container.ProgressBar.Minimum = 0
            progress_bar_container.ProgressBar.Maximum = test_list.Tables(0).Rows.Count + 8

            display.IncrementProgressBarAndDisplayMessage(1, MultiLang.Translate("Exporting Asset Data..."))
            Dim asset_ds As DataSet = Nothing
            getExportAsset(asset_ds, asset_org_site, asset_uuid)
            AddEmptyTables(asset_ds, "asset_chr_data", "asset_num_data", "meas_location")
            ' The package's asset row is keyed by UUID alone: the import takes an asset_UUID column there for the key.
            If asset_ds.Tables("asset").Columns.Contains("UUID") AndAlso asset_ds.Tables("asset").Columns.Contains("asset_uuid") Then asset_ds.Tables("asset").Columns.Remove("asset_uuid")
            WritePackageTable(asset_ds, "Export_Asset")
            Dim alarm_ds As DataSet = Nothing
            getExportAlarmReg(alarm_ds, asset_org_site, asset_uuid)
            WritePackageTable(alarm_ds, "Export_Alarm_Reg")

            display.IncrementProgressBarAndDisplayMessage(1, MultiLang.Translate("Exporting Message Data..."))
            Dim message_ds As DataSet = Nothing
            getAssetExportMessages(message_ds, asset_org_site, asset_uuid)
            If message_ds Is Nothing Then message_ds = New DataSet
            AddEmptyTables(message_ds, "messages")
            WritePackageTable(message_ds, "Export_Message")

            display.IncrementProgressBarAndDisplayMessage(1, MultiLang.Translate("Exporting Probe Data..."))
            Dim probe_ds As DataSet = Nothing
            getExportTestProbe(probe_ds, asset_org_site, asset_uuid)
            WritePackageTable(probe_ds, "Export_Probe")

            ' The exporting agent, the messages' and the tests' agents.
            Dim agent_ds As New DataSet
            getExportAgent(agent_ds, Nothing, "")
            If message_ds IsNot Nothing AndAlso message_ds.Tables.Contains("messages") AndAlso message_ds.Tables("messages").Columns.Contains("agent_uuid") Then
                getExportAgent(agent_ds, message_ds, "messages")
            End If
            Dim test_number As Integer = 0
            For Each test_row As DataRow In test_list.Tables(0).Rows
                If display.isProgressCancelled OrElse display.skipTheRestOfTheTests Then Exit For
                If _testFilterMaxPDPExportSizeInKiloBytes > 0 AndAlso _currentExportSize > _testFilterMaxPDPExportSizeInKiloBytes * 1000 Then Exit For
                test_number += 1
                display.IncrementProgressBarAndDisplayMessage(1, MultiLang.TranslateFormat("Exporting Test [{0}/{1}] : {2} ...", test_number, test_list.Tables(0).Rows.Count, test_row("gmt_event")))
                Dim test_ds As DataSet = Nothing
                getExportTest(test_ds, test_row)
                WritePackageTable(test_ds, "Export_Test_" & test_number)
                If test_ds.Tables.Contains("belmemex_test_event") Then getExportAgent(agent_ds, test_ds, "belmemex_test_event")
            Next
            If display.isProgressCancelled Then
                FilesControl.ClearFolder(TempDir, False)
                progress_bar_container.Hide()
                Return False
            End If

            display.IncrementProgressBarAndDisplayMessage(1, MultiLang.Translate("Exporting Agent Data..."))
            getExportBelmeMexAgent(agent_ds)
            ' The package holds each agent's password as base64 text, as the import decodes it.
            Dim agents As DataTable = agent_ds.Tables("belmemex_agent")
            If agents IsNot Nothing AndAlso agents.Columns.Contains("password") AndAlso agents.Columns("password").DataType Is GetType(Byte()) Then
                Dim passwords = agents.Rows.Cast(Of DataRow)().Select(Function(r) If(TypeOf r("password") Is Byte(), Convert.ToBase64String(CType(r("password"), Byte())), "")).ToList()
                agents.Columns.Remove("password")
                agents.Columns.Add("password", GetType(String))
                For i As Integer = 0 To agents.Rows.Count - 1
                    agents.Rows(i)("password") = passwords(i)
                Next
            End If
            WritePackageTable(agent_ds, "Export_Agent")

            display.IncrementProgressBarAndDisplayMessage(1, MultiLang.Translate("Exporting Site Data..."))
            Dim site_ds As DataSet = Nothing
            getExportAssetSite(site_ds, asset_org_site)
            getExportAgentSite(agent_ds, "agent", site_ds)
            Dim enterprise_ds As DataSet = Nothing
            getExportDBEnterprise(enterprise_ds, site_ds.Tables("site").Rows(0)("enterprise_id"))
            getExportSiteEnterprise(site_ds, enterprise_ds)
            WritePackageTable(site_ds, "Export_site")
            WritePackageTable(enterprise_ds, "Export_Enterprise")

            Call New Global.DataSync.belmemex.datasync.ExportVersion().CreateVersionDataset(CStr(_ui.activeSelection.CurrentDBVersion)).WriteXml(BuildTempPath("version_header.pdx"), XmlWriteMode.WriteSchema)

            display.IncrementProgressBarAndDisplayMessage(1, MultiLang.Translate("Packing Data..."))
            If File.Exists(file_path) Then File.Delete(file_path)
            Compression.ZipFile.CreateFromDirectory(TempDir, file_path)
            FilesControl.ClearFolder(TempDir, False)
            display.ProgressCompleted(MultiLang.Translate("Complete!"), show_messages)
            If show_messages Then
                MessageBox.Show(MultiLang.Translate("Single Asset Export has completed successfully!"), MultiLang.Translate("Single Asset Export"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            FilesControl.ClearFolder(TempDir, False)
            If show_messages Then
                MessageBox.Show(MultiLang.Translate("Unexpected problems while exporting. Please try again."), MultiLang.Translate("Single Asset Export"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                progress_bar_container.Hide()
            End If
            Return False
        End Try
    End Function

    ''' <summary>The tables the import reads that the data set leaves out where the asset has no rows: empty, as the database holds them.</summary>
    Private Sub AddEmptyTables(ByVal data As DataSet, ByVal ParamArray table_names() As String)
        For Each table_name In table_names
            If data.Tables.Contains(table_name) Then Continue For
            Dim empty As DataTable = _pdo.getTableDataList(table_name, False, "where 1 = 0").Tables(0).Copy()
            empty.TableName = table_name
            data.Tables.Add(empty)
        Next
    End Sub

    ''' <summary>One package table: the data set's schema as name.pdd and its data as name.pdx in the temp folder.</summary>
    Private Sub WritePackageTable(ByVal data As DataSet, ByVal name As String)
        If data Is Nothing Then data = New DataSet
        data.WriteXmlSchema(BuildTempPath(name & ".pdd"))
        data.WriteXml(BuildTempPath(name & ".pdx"))
        _currentExportSize += New FileInfo(BuildTempPath(name & ".pdx")).Length
    End Sub

    ''' <summary>The database's stored catch-up on the imported asset, from the package's database version to this one.</summary>
    Private Function runAssetByAssetCatchUp(ByVal asset_org_site As String, ByVal asset_uuid As String) As Boolean
        Return _pdo.runAssetByAssetCatchUp(asset_org_site, asset_uuid, New DataSet, VersionAsNumber(_importPDPDBVersion), VersionAsNumber(CStr(_ui.activeSelection.CurrentDBVersion)))
    End Function

    ''' <summary>The first part of a version "1040.0.0" as a number (1040); 0 for none.</summary>
    Private Shared Function VersionAsNumber(ByVal version As String) As Integer
        Dim number As Integer
        If version Is Nothing OrElse Not Integer.TryParse(version.Split("."c)(0), number) Then Return 0
        Return number
    End Function

    ''' <summary>The rows of a package table (its .pdd schema and .pdx data) whose key the database does not hold yet.</summary>
    Private Function ReadNewRows(ByVal pdd_file_path As String, ByVal table_name As String, ByVal key_column As String, ByVal gmt_event As String) As DataSet
        If Not File.Exists(pdd_file_path) Then Return Nothing
        Dim package_ds As New DataSet
        package_ds.ReadXmlSchema(pdd_file_path)
        package_ds.ReadXml(pdd_file_path.Replace(".pdd", ".pdx"))
        If Not package_ds.Tables.Contains(table_name) Then Return Nothing
        SetUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, package_ds)
        Dim current_ds As DataSet = _pdo.getTableDataList(table_name, False, "")
        Dim table As DataTable = package_ds.Tables(table_name)
        For i As Integer = table.Rows.Count - 1 To 0 Step -1
            If current_ds.Tables(0).Select(key_column & " = '" & table.Rows(i)(key_column).ToString.Replace("'", "''") & "'").Length > 0 Then
                table.Rows.RemoveAt(i)
            End If
        Next
        If table.Rows.Count = 0 Then Return Nothing
        Return package_ds
    End Function

    Private Sub insertEnterprise(ByVal enterprise_file_path As String, ByVal gmt_event As String)
        Dim new_rows As DataSet = ReadNewRows(enterprise_file_path, "enterprise", "enterprise_id", gmt_event)
        If new_rows IsNot Nothing Then _pdo.insertDataSyncRefTable(new_rows)
    End Sub

    Private Sub insertSite(ByVal site_file_path As String, ByVal gmt_event As String)
        Dim new_rows As DataSet = ReadNewRows(site_file_path, "site", "site_code", gmt_event)
        If new_rows IsNot Nothing Then _pdo.insertDataSyncRefTable(new_rows)
    End Sub

    Private Sub insertEAC(ByVal eac_file_path As String, ByVal gmt_event As String)
        Dim new_rows As DataSet = ReadNewRows(eac_file_path, "eac", "UUID", gmt_event)
        If new_rows IsNot Nothing Then
            new_rows.DataSetName = "insert_eac"
            _pdo.createEAC(new_rows)
        End If
    End Sub

    ''' <summary>
    ''' A package written by another version of the program may hold columns this database does not have: they are
    ''' dropped from the package's tables before the import writes them.
    ''' </summary>
    Private Sub filterImportDatasetBasedOnSiteVersion(ByRef import_dataset As DataSet)
        For Each table As DataTable In import_dataset.Tables
            Dim structure_ds As DataSet
            Try
                structure_ds = _pdo.getTableDataList(table.TableName, False, "where 1 = 0")
            Catch ex As Exception
                Continue For
            End Try
            If structure_ds Is Nothing OrElse structure_ds.Tables.Count = 0 OrElse structure_ds.Tables(0).Columns.Count = 0 Then Continue For
            For Each column As DataColumn In table.Columns.Cast(Of DataColumn)().ToArray()
                If Not structure_ds.Tables(0).Columns.Contains(column.ColumnName) AndAlso table.PrimaryKey.All(Function(k) k IsNot column) Then
                    table.Columns.Remove(column)
                End If
            Next
        Next
    End Sub

    ''' <summary>The package's messages of the asset that the database does not hold (link: the ones it holds already).</summary>
    Private Sub insertMessage(ByVal import_messages_dataset As DataSet, ByVal import_message_link_dataset As DataSet, ByVal asset_uuid As String)
        Dim messages As DataTable = import_messages_dataset.Tables("messages")
        If messages Is Nothing Then Exit Sub
        If General.isValidDataset(import_message_link_dataset) AndAlso import_message_link_dataset.Tables(0).Columns.Contains("msg_UUID") Then
            For i As Integer = messages.Rows.Count - 1 To 0 Step -1
                If import_message_link_dataset.Tables(0).Select("msg_UUID = '" & messages.Rows(i)("msg_UUID").ToString & "'").Length > 0 Then
                    messages.Rows.RemoveAt(i)
                End If
            Next
        End If
        If messages.Rows.Count = 0 Then Exit Sub
        import_messages_dataset.DataSetName = "insert_message_without_blob_data"
        _pdo.transferAssetMsg(import_messages_dataset)
    End Sub

    ''' <summary>One test of the package, written whole (createTest, forced).</summary>
    Private Sub insertTest(ByRef test_dataset As DataSet, ByVal asset_spa_alarm_reg_dataset As DataSet, ByVal meas_loc_datatable As DataTable, Optional ByRef import_logging As clsLogging = Nothing)
        Try
            _pdo.createTest(test_dataset, Nothing, True, False, 1, True, _ui.activeselection.site.site_code)
        Catch ex As Exception
            If import_logging IsNot Nothing Then import_logging.add("Test could not be imported", clsLogging.logType.EXCEPTION, ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Imports one asset from an asset XML file into the folder the progress form holds: the file is a data set with tables
    ''' asset (one row: its type as as_db_site, as_db_id, as_type_code, and the fields fillTemplatewithXMLData reads),
    ''' asset_num_data (an_type_code, data_value) and asset_chr_data (ac_type_code, data_value). The values go into the
    ''' type's asset template (once the file's required entries are found in it, areRequiredFieldsFilled), which is checked
    ''' against its limits and saved as a new asset on the folder.
    ''' </summary>
    Public Sub importAsssetFromXML(ByVal file_path As String, ByRef progress_bar_container As FormImportExportProgress)
        Dim segment_site As String = progress_bar_container.SegmentSite
        Dim asset_guid As String = ""
        Try
            Dim import_xml_dataset As New DataSet
            import_xml_dataset.ReadXml(file_path)
            ' The type's template, with the file's required nameplate entries checked against it (a file without them,
            ' or that is no asset XML, stops here).
            Dim asset_template As DataSet = Nothing
            If Not areRequiredFieldsFilled(import_xml_dataset, asset_template) Then
                progress_bar_container.Hide()
                MessageBox.Show(MultiLang.Translate("Please check your XML entries."), MultiLang.Translate("Missing XML Entry"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            progress_bar_container.ProgressBar.Maximum = 5
            Dim as_db_site As String = import_xml_dataset.Tables("asset").Rows(0)("as_db_site").ToString
            Dim as_db_id As String = import_xml_dataset.Tables("asset").Rows(0)("as_db_id").ToString
            Dim as_type_code As String = import_xml_dataset.Tables("asset").Rows(0)("as_type_code").ToString
            Dim asset_type As DataSet = _pdo.getBelmeMexAssetTypesInfo(as_db_site, as_db_id, as_type_code)
            fillTemplatewithXMLData(progress_bar_container, asset_template, import_xml_dataset, segment_site, as_db_site, as_db_id, as_type_code,
                                    asset_type.Tables(0).Rows(0)("belmemex_as_type_id").ToString)
            If Not allXMLEntriesAreWithinMinMaxLimit(asset_template) Then
                progress_bar_container.Hide()
                Exit Sub
            End If
            Dim keys As New DataSet
            _pdo.createAsset(asset_template, "", segment_site, keys)
            asset_guid = keys.Tables("keys").Rows(0)("value").ToString
            insertAssetOnSegment(segment_site, progress_bar_container.SegmentUUID, segment_site, asset_guid, 0, General.convertTestDateTime(Now.ToUniversalTime, 0))
            progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Maximum
            progress_bar_container.Hide()
            Dim folder As New methodInterfaceObjects.SegmentAndAssetInfo
            folder.AssetOrgSite = segment_site
            folder.AssetUUID = asset_guid
            folder.SegmentSite = segment_site
            folder.SegmentUUID = progress_bar_container.SegmentUUID
            folder.updateSelections = True
            Dim asset_manager As Object = _ui.getComponentRef("AssetManager")
            asset_manager.methodInterface("ReloadFolderAndDisplayAsset", folder)
            MessageBox.Show(MultiLang.Translate("Single Asset Import has completed successfully!"), MultiLang.Translate("Single Asset Import"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            If asset_guid <> "" Then cleanUpFailedImport(segment_site, asset_guid)
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Unexpected problems while importing. Please try again."), MultiLang.Translate("Single Asset Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            progress_bar_container.Hide()
        End Try
    End Sub

End Class

' Moves fault zone and test data between DataSets and pairs of schema (.pdd) and data (.pdx) XML
' files in the temp folder. CreateFaultExportXML copies a fault zone dataset into a new AssetInfo,
' Abstract and Details layout. ImportTest reads numbered test files one by one and skips tests the
' asset already has. For each new test it binds the rows to the target asset and agent, remaps
' test location item ids through consolidateOldTestLocItemIDWithNewTestLocItemID, then passes the
' test to insertTest. The remaining helpers change an imported asset dataset in place: they add
' UUID columns and convert severity rank columns to health level columns.
Imports System.Data
Imports System.Globalization
Imports System.Linq
Imports belmemex.services
Imports System.IO
Imports Util
Imports belmemex.components.forms
Imports belmemex.util

Partial Public Class clsImportExport
    ''' <summary>
    ''' Adds three new tables to export_dataset, so that dataset must not already hold tables named
    ''' AssetInfo, Abstract or Details, or Tables.Add throws. The caller's faultzone_dataset is also
    ''' changed: its AssetInfo table is removed and its colours are converted.
    ''' </summary>
    Public Sub CreateFaultExportXML(ByRef export_dataset As DataSet, faultzone_dataset As DataSet)
        'Create the AssetInfo datatable for the export
        Dim dt As DataTable = New DataTable
        dt.TableName = "AssetInfo"
        ' The empty third argument is the column expression, so each column is a plain stored
        ' value, not a computed one.
        dt.Columns.Add(New DataColumn("AssetUUID", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("AssetOrgSite", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("AssetTypeID", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("user_asset_id", Type.GetType("System.String"), ""))

        ' Column and table name lookups are case-insensitive, so "assetinfo" and "severityName"
        ' find the same table and column that are filled in later under other casing. The optional
        ' columns exist in the export only when the source has them.
        If faultzone_dataset.Tables("assetinfo").Columns.Contains("severityName") Then
            dt.Columns.Add(New DataColumn("AssetCondition", Type.GetType("System.String"), ""))
            dt.Columns.Add(New DataColumn("lc_color_code", Type.GetType("System.String"), ""))
        End If
        If faultzone_dataset.Tables("assetinfo").Columns.Contains("segment_uuid") Then
            dt.Columns.Add(New DataColumn("segment_uuid", Type.GetType("System.String"), ""))
            dt.Columns.Add(New DataColumn("segmentSite", Type.GetType("System.String"), ""))
            dt.Columns.Add(New DataColumn("segmentName", Type.GetType("System.String"), ""))
        End If

        ' Each table is attached as soon as it is built; dt is then reused for the next one.
        export_dataset.Tables.Add(dt)

        dt = New DataTable
        dt.TableName = "Abstract"
        dt.Columns.Add(New DataColumn("FaultZone", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("Condition", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("backcolor", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("forecolor", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("bold", Type.GetType("System.Boolean"), ""))
        dt.Columns.Add(New DataColumn("FaultZone_ID", Type.GetType("System.String"), ""))
        export_dataset.Tables.Add(dt)
        dt = New DataTable
        dt.TableName = "Details"
        dt.Columns.Add(New DataColumn("FaultZone", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("TestTypeName", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("TestTypeLabel", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("Value", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("TestDate", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("backColor", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("foreColor", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("SubZone", Type.GetType("System.String"), ""))
        dt.Columns.Add(New DataColumn("bold", Type.GetType("System.Boolean"), ""))
        dt.Columns.Add(New DataColumn("FaultZone_ID", Type.GetType("System.String"), ""))
        export_dataset.Tables.Add(dt)

        ' Put The FaultZone XML Into A Dataset
        Dim drow As DataRow
        Dim sdrow As DataRow

        ' Only the first AssetInfo row is exported; if the source table is empty, Rows(0) throws
        ' before anything is copied.
        sdrow = faultzone_dataset.Tables("AssetInfo").Rows(0)

        '***************** Insert Asset Information
        drow = export_dataset.Tables("AssetInfo").NewRow()
        drow.Item("AssetUUID") = sdrow.Item("AssetUUID").ToString
        drow.Item("AssetOrgSite") = sdrow.Item("AssetOrgSite")
        drow.Item("AssetTypeID") = sdrow.Item("AssetTypeID")
        drow.Item("AssetName") = (sdrow.Item("AssetName"))
        drow.Item("AssetLocation") = (sdrow.Item("AssetLocation"))

        drow.Item("as_db_id") = sdrow.Item("as_db_id")
        drow.Item("as_db_site") = sdrow.Item("as_db_site")
        drow.Item("as_type_code") = sdrow.Item("as_type_code")
        drow.Item("user_asset_id") = sdrow.Item("user_asset_id")

        ' Repeats the column checks made when the schema was built, so values are written only
        ' into columns that were created.
        If faultzone_dataset.Tables("AssetInfo").Columns.Contains("SeverityName") Then
            ' The source severity name is stored under the export's AssetCondition column.
            drow.Item("AssetCondition") = sdrow.Item("SeverityName")
            drow.Item("lc_color_code") = sdrow.Item("lc_color_code")
        End If
        If faultzone_dataset.Tables("AssetInfo").Columns.Contains("segment_uuid") Then
            drow.Item("segment_uuid") = sdrow.Item("segment_uuid")
            drow.Item("segmentSite") = sdrow.Item("segmentSite")
            drow.Item("segmentName") = (sdrow.Item("segmentName"))
        End If
        export_dataset.Tables("AssetInfo").Rows.Add(drow)
        ' AssetInfo is taken out of the source before the colour conversion, so SetToRGBColor sees
        ' only the remaining tables.
        faultzone_dataset.Tables.Remove(faultzone_dataset.Tables("AssetInfo"))

        'change number forecolor and backcolor to RGB format first so that PDM Board App will understand (compiled dll)
        SetToRGBColor(faultzone_dataset)

        ' Abstract rows are copied field by field into the export schema; any extra source columns
        ' are dropped.
        For Each sdrow In faultzone_dataset.Tables("Abstract").Rows
            drow = export_dataset.Tables("Abstract").NewRow()
            drow.Item("FaultZone") = sdrow.Item("FaultZone")
            drow.Item("Condition") = sdrow.Item("Condition")
            drow.Item("backcolor") = sdrow.Item("backcolor")
            drow.Item("forecolor") = sdrow.Item("forecolor")
            drow.Item("bold") = sdrow.Item("bold")
            drow.Item("FaultZone_ID") = sdrow.Item("FaultZone_ID")
            export_dataset.Tables("Abstract").Rows.Add(drow)
        Next

        Dim sValue As Double

        For Each sdrow In faultzone_dataset.Tables("Details").Rows
            drow = export_dataset.Tables("Details").NewRow()
            drow.Item("FaultZone") = sdrow.Item("FaultZone")
            drow.Item("TestTypeName") = sdrow.Item("TestTypeName")
            drow.Item("TestTypeLabel") = sdrow.Item("TestTypeLabel")
            ' Values are parsed with the invariant culture. For example "12.5" becomes 12.5 and is
            ' written as "12.50", using the current culture's decimal separator. Text such as "OK"
            ' fails to parse and is copied unchanged.
            If (Double.TryParse(sdrow.Item("Value").ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, sValue)) Then
                drow.Item("Value") = Format(sValue, "0.00")
            Else
                drow.Item("Value") = sdrow.Item("Value")
            End If
            drow.Item("TestDate") = sdrow.Item("TestDate")
            drow.Item("backColor") = sdrow.Item("backColor")
            drow.Item("foreColor") = sdrow.Item("foreColor")
            drow.Item("SubZone") = sdrow.Item("SubZone")
            drow.Item("bold") = sdrow.Item("bold")
            drow.Item("FaultZone_ID") = sdrow.Item("FaultZone_ID")
            export_dataset.Tables("Details").Rows.Add(drow)
        Next

        ' Marks every added row as Unchanged, so the export dataset carries no pending changes.
        export_dataset.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Each test file is imported only if the asset has no stored test with the same type, section
    ''' and gmt_event text. The progress bar advances once per file, whether the test is imported or
    ''' skipped.
    ''' </summary>
    Public Sub ImportTest(asset_org_site As String, asset_uuid As String, gmt_event As String, import_test_count As Integer, meas_loc_datatable As DataTable,
                          ByRef progress_bar_container As FormImportExportProgress,
                          ByRef import_logging As clsLogging, Optional test_loc_ref_dataset As DataSet = Nothing)

        Dim test_event_id As Short

        Dim test_dataset As DataSet = New DataSet
        Dim asset_spa_alarm_reg_dataset As DataSet = New DataSet

        Dim agent_dataset As DataSet = New DataSet
        Dim local_agent_dataset As DataSet = New DataSet

        Dim temp_test_dataset As DataSet = New DataSet

        Dim drows As DataRow()

        Dim test_type_id, belmemex_as_sect_id As Integer
        Dim gmt_test_event As String
        Dim config_uuid As String = ""

        ' Existing tests and alarm registrations are loaded once, before the loop, and are used to
        ' check every file.
        test_dataset = _pdo.getTestEventsByAssetList(asset_org_site, asset_uuid)
        asset_spa_alarm_reg_dataset = _pdo.getSpaAlarmReg(asset_org_site, asset_uuid)

        ' The agent list is reloaded inside the loop after an agent is inserted, so later files
        ' see the new agent.
        agent_dataset = _pdo.getBelmeMexAgentList(, False)

        'import agent - for every 'Export_Test_n.pdx, there should be a matched 'Export_Agent.pdx'
        '2011.01.20 - also need to check if the agent_uuid exists.  If not, need to add agent_uuid into the database before importing the test
        test_event_id = 1

        ' The agent files are read before any test file and must be present, or ReadXmlSchema and
        ' ReadXml throw.
        local_agent_dataset.ReadXmlSchema(BuildTempPath("Export_Agent.pdd"))
        local_agent_dataset.ReadXml(BuildTempPath("Export_Agent.pdx"))
        updateAgentUUIDOnAgentTable(local_agent_dataset)

        ' Files are numbered from 1 upward. The loop stops at the first missing number, so a gap
        ' in the numbering ends the import.
        While (File.Exists(BuildTempPath("Export_Test_" & test_event_id & ".pdx")))
            temp_test_dataset.ReadXmlSchema(BuildTempPath("Export_Test_" & test_event_id & ".pdd"))
            temp_test_dataset.ReadXml(BuildTempPath("Export_Test_" & test_event_id & ".pdx"))

            ' Only the first belmemex_test_event row of each file is used for the duplicate check.
            test_type_id = temp_test_dataset.Tables("belmemex_test_event").Rows(0).Item("test_type_id")
            belmemex_as_sect_id = temp_test_dataset.Tables("belmemex_test_event").Rows(0).Item("belmemex_as_sect_id")
            gmt_test_event = temp_test_dataset.Tables("belmemex_test_event").Rows(0).Item("gmt_event")

            If temp_test_dataset.Tables("belmemex_test_event").Columns.Contains("eam_config_uuid") Then
                If (String.IsNullOrEmpty("eam_config_uuid") = False) Then
                    config_uuid = temp_test_dataset.Tables("belmemex_test_event").Rows(0).Item("eam_config_uuid").ToString()
                End If
            End If

            If (import_logging Is Nothing = False) Then
                import_logging.add("Checking Test " & test_event_id & " : " & gmt_test_event & "...")
            End If

            progress_bar_container.ProgressBar.Value += 1
            progress_bar_container.lblMessage.Text = MultiLang.TranslateFormat("Importing Test [{0}/{1}] : {2} ...", test_event_id, import_test_count, gmt_test_event)
            ' Lets the progress form repaint between files during this long, single-threaded loop.
            Application.DoEvents()

            ' String values are quoted in the filter and integers are not. gmt_event must
            ' therefore match the stored text exactly.
            drows = test_dataset.Tables("q_belmemex_test_event_by_asset").Select("asset_UUID = '" & asset_uuid & "'  AND test_type_id = " & test_type_id & " AND belmemex_as_sect_id = " & belmemex_as_sect_id & " AND gmt_event = '" & gmt_test_event & "'")

            If (drows.Length = 0) Then
                Dim isNewAgent = False
                updateAgentUUIDOnAgentTable(agent_dataset)
                updateBELMEMEXTestEventWithAgentUUID(temp_test_dataset)

                Dim row = temp_test_dataset.Tables("belmemex_test_event").Rows(0)
                ' Looks up the test's agent among the agents already in the database.
                Dim drows_agent = agent_dataset.Tables(0).Select("agent_uuid='" + row("agent_uuid").ToString() + "'")
                row = Nothing
                If drows_agent.Length = 0 Then
                    isNewAgent = True

                    ' When the first local agent not yet in the database is found, the whole local
                    ' agent dataset is inserted once and the agent list is reloaded. The loop then
                    ' exits, so each test inserts agents at most once.
                    For Each arows As DataRow In local_agent_dataset.Tables(0).Rows
                        If agent_dataset.Tables(0).Select("agent_uuid='" + arows("agent_uuid").ToString() + "'").Length = 0 Then
                            insertAgent(local_agent_dataset)
                            agent_dataset = _pdo.getBelmeMexAgentList(, False)
                            Exit For
                        End If
                    Next
                End If

                For Each dt As DataTable In temp_test_dataset.Tables

                    ' Not binds tighter than And here, so only tables that have asset_id but lack
                    ' asset_UUID get a new Guid column.
                    If Not dt.Columns.Contains("asset_UUID") And dt.Columns.Contains("asset_id") Then
                        dt.Columns.Add("asset_UUID", Type.GetType("System.Guid"))
                    End If

                    If (dt.Columns.Contains("asset_UUID")) Then
                        For i = 0 To dt.Rows.Count - 1
                            ' Every row is rebound to the target asset whatever asset it came
                            ' from. New Guid throws if asset_uuid is not in GUID format.
                            dt.Rows(i)("asset_UUID") = New Guid(asset_uuid)

                            ' For a new agent, the agent site and uuid are taken from the first
                            ' row of the local agent table.
                            If (isNewAgent) Then
                                If (dt.Columns.Contains("org_agent_site")) Then
                                    dt.Rows(i)("org_agent_site") = local_agent_dataset.Tables(0).Rows(0)("org_agent_site").ToString()
                                End If
                                If (dt.Columns.Contains("agent_uuid")) Then
                                    dt.Rows(i)("agent_uuid") = local_agent_dataset.Tables(0).Rows(0)("agent_uuid").ToString()
                                End If
                            End If
                        Next
                    End If
                Next

                ' The audit site code comes from the site currently selected in the UI, not from
                ' the file.
                Dim db_site_code As String = _ui.activeselection.site.site_code

                SetUpdateAuditInfo(db_site_code, gmt_event, temp_test_dataset)
                If (import_logging Is Nothing = False) Then
                    import_logging.add("Importing test - " & gmt_test_event)
                End If
                ' test_loc_ref_dataset may be Nothing; in that case the remapping makes no
                ' changes.
                consolidateOldTestLocItemIDWithNewTestLocItemID(temp_test_dataset, test_loc_ref_dataset, "belmemex_test_event", import_logging)

                insertTest(temp_test_dataset, asset_spa_alarm_reg_dataset, meas_loc_datatable, import_logging)
            End If

            test_event_id += 1

            ' Empties the dataset so the next file's schema and rows load into a clean dataset,
            ' and rows from this test are not inserted again.
            temp_test_dataset.Tables.Clear()

        End While

    End Sub

    ''' <summary>
    ''' The file name is built from config_uuid. Nothing happens if that .pdx file does not exist.
    ''' </summary>
    Public Sub ImportEAMConfigHistory(ByVal config_uuid As String,
                          ByRef progress_bar_container As FormImportExportProgress,
                          ByRef import_logging As clsLogging)
        Dim xmlname = "Export_eam_config_" & config_uuid
        If (File.Exists(BuildTempPath(xmlname & ".pdx"))) Then
            Dim config_dataset As DataSet = New DataSet
            config_dataset.ReadXmlSchema(BuildTempPath(xmlname & ".pdd"))
            config_dataset.ReadXml(BuildTempPath(xmlname & ".pdx"))
            If (import_logging Is Nothing = False) Then
                import_logging.add("Checking EAM Config " & config_uuid & " : ...")
            End If

            progress_bar_container.lblMessage.Text = MultiLang.Translate("Importing EAM Config : ") + config_uuid + " ..."
            Application.DoEvents()

            Dim lastUpdateDate = ""
            ' lastUpdateDate is passed in to be filled by the query.
            _pdo.getEAMConfigurationHistory(, , , , , config_uuid, True, lastUpdateDate)
            ' A value of 0 is taken to mean no stored history, and only then is the configuration
            ' created. CInt throws if the value is not numeric.
            If (CInt(lastUpdateDate) = 0) Then
                _pdo.createEAMConfigurationHistory(config_dataset, , True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows in table_name have their test_loc_item_id replaced using reference rows that share the
    ''' same section and tech class and have has_drive=0 and excite_type=0. Any error is logged and
    ''' swallowed, so rows updated before the error keep their new ids.
    ''' </summary>
    Public Sub consolidateOldTestLocItemIDWithNewTestLocItemID(ByRef import_dataset As DataSet, test_loc_ref_dataset As DataSet, table_name As String, ByRef import_logging As clsLogging)

        Try
            If (test_loc_ref_dataset Is Nothing = False) Then
                If (import_dataset.Tables.Contains(table_name)) Then
                    For Each frow As DataRow In import_dataset.Tables(table_name).Rows

                        'query for the belmemex_as_sect and the belmemex_tech_class in the test_loc_ref_dataset
                        'example: belmemex_as_sect_id=900020 and belmemex_tech_class_id=42
                        Dim test_loc_rows As DataRow() = test_loc_ref_dataset.Tables(0).Select("belmemex_as_sect_id=" & frow("belmemex_as_sect_id") & " and belmemex_tech_class_id=" & frow("belmemex_tech_class_id") & " and has_drive=0 and excite_type=0")

                        For Each test_loc_row As DataRow In test_loc_rows
                            Dim consolidated_new_import_test_loc_item_id = False
                            ' old_test_loc_item_id holds a comma-separated list. For example, "12,
                            ' 15" splits into "12" and " 15", and each part is trimmed before the
                            ' comparison.
                            Dim old_test_loc_id_array As String() = test_loc_row("old_test_loc_item_id").ToString().Split(",")

                            For Each old_test_loc_id As String In old_test_loc_id_array
                                ' With a row id of 15 and the list above, the second entry matches
                                ' and the row takes the reference row's test_loc_item_id.
                                If (frow("test_loc_item_id") = old_test_loc_id.Trim()) Then
                                    If (import_logging Is Nothing = False) Then
                                        import_logging.add("old_test_loc_id ( " & old_test_loc_id.Trim() & " ) changed to " & test_loc_row("test_loc_item_id"))
                                    End If
                                    frow("test_loc_item_id") = test_loc_row("test_loc_item_id")
                                    consolidated_new_import_test_loc_item_id = True
                                    Exit For
                                End If
                            Next

                            ' After the first successful remap, later reference rows are ignored,
                            ' so a row is changed at most once.
                            If (consolidated_new_import_test_loc_item_id) Then
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

        Catch ex As Exception
            If (import_logging Is Nothing = False) Then
                import_logging.add("Error consolidating New Test Loc Item ID - ", clsLogging.logType.EXCEPTION, ex)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' row_cnt is a table index here. Each table that has neither asset_UUID nor UUID gets an
    ''' asset_UUID column, with every row set to the same asset_uuid. A failure in one table is
    ''' swallowed and the loop moves on to the next table.
    ''' </summary>
    Public Sub fillImportDatasetWithAssetUUID(ByRef asset_dataset As DataSet, asset_uuid As String)
        'when importing asset dataset, there will be no asset_uuid in the table in order to check whether we should use import site asset or match site asset

        Dim table_cnt As Integer = asset_dataset.Tables.Count - 1
        Dim row_cnt As Integer

        For row_cnt = 0 To table_cnt
            Try
                Dim table_name As String = asset_dataset.Tables(row_cnt).TableName.ToLower
                Dim column_name As String = "asset_UUID"
                If Not asset_dataset.Tables(row_cnt).Columns.Contains(column_name) And Not asset_dataset.Tables(row_cnt).Columns.Contains("UUID") Then
                    asset_dataset.Tables(row_cnt).Columns.Add(column_name, Type.GetType("System.Guid"))

                    For Each datarow As DataRow In asset_dataset.Tables(row_cnt).Rows
                        datarow.Item(column_name) = New Guid(asset_uuid)
                    Next
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Gives each meas_location row a fresh random GUID, but only when the table has no UUID column
    ''' yet. Existing UUIDs are never overwritten.
    ''' </summary>
    Public Sub fillImportAssetDatasetWithMeasLocUUID(ByRef asset_dataset As DataSet)
        'when importing asset meas location dataset, there will be a column called uuid in the table. 
        'In asset dataset, there will be no asset_uuid or uuid_. We need to populate it ourselves as a guid.
        Dim new_uuid As String
        Dim datarow As DataRow

        ' If the dataset has no meas_location table, the resulting exception is swallowed and the
        ' dataset is left unchanged.
        Try
            If Not asset_dataset.Tables("meas_location").Columns.Contains("UUID") Then
                asset_dataset.Tables("meas_location").Columns.Add("UUID", Type.GetType("System.Guid"))

                For Each datarow In asset_dataset.Tables("meas_location").Rows
                    ' The GUID is stored as a string and converted back when written into the
                    ' Guid-typed column.
                    new_uuid = Guid.NewGuid.ToString
                    datarow.Item("UUID") = new_uuid
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the first asset row is converted.
    ''' </summary>
    Public Sub updateImportAssetDatasetTableWithHealthLevelID(ByRef asset_dataset As DataSet)
        '2010.08.28
        'meet health requirement'
        'need to update the lc_severity_rank column to lc_health_level_id'

        Try
            If (asset_dataset.Tables("asset").Columns.Contains("lc_severity_rank")) Then
                Dim severity_rank_new As Integer = 0

                ' Severity ranks map to health levels as 0→5, 1→4, 5→3 and 10→2. For example, a
                ' rank of "5" is stored as 3. Any other value becomes 0.
                Select Case asset_dataset.Tables("asset").Rows(0).Item("lc_severity_rank").ToString
                    Case "0"
                        severity_rank_new = 5
                    Case "1"
                        severity_rank_new = 4
                    Case "5"
                        severity_rank_new = 3
                    Case "10"
                        severity_rank_new = 2
                End Select

                ' The converted value is written back into the old column before the rename, so
                ' the renamed column holds health levels.
                asset_dataset.Tables("asset").Rows(0).Item("lc_severity_rank") = severity_rank_new

                ' If lc_health_level_id already exists, the rename is skipped. The converted value
                ' then stays in lc_severity_rank.
                If Not asset_dataset.Tables("asset").Columns.Contains("lc_health_level_id") Then
                    asset_dataset.Tables("asset").Columns("lc_severity_rank").ColumnName = "lc_health_level_id"
                End If
            End If

            ' The timestamp column is renamed only when the target name is not already taken,
            ' since two columns in one table cannot share a name.
            If asset_dataset.Tables("asset").Columns.Contains("lc_gmt_last_sev_rank_chg") And Not asset_dataset.Tables("asset").Columns.Contains("lc_gmt_last_health_level_chg") Then
                asset_dataset.Tables("asset").Columns("lc_gmt_last_sev_rank_chg").ColumnName = "lc_gmt_last_health_level_chg"
            End If
        Catch ex As Exception
            ' Unlike the other helpers, this method passes failures on to the caller.
            Throw ex
        End Try

    End Sub

End Class

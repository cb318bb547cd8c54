' Merges one asset's tests into another asset, exports agent-related tables to temporary XML
' files, and imports a PI test CSV into an asset. The merge reads its source and target from a
' single-row "Merge" table. It counts the source events to size the progress bar, merges the
' tests, cleans up the source, runs catch-up on the target and then refreshes the asset manager.
' The CSV import runs in this order: a settings dialog, loading the CSV, a duplicate check,
' building the reading array, an over-range lookup by charge voltage, the status and index
' calculation, a save, and then writing an import stamp back into the CSV. Option Strict Off
' allows the late-bound calls on the CSV loader and the implicit conversions from DataRow items
' used throughout.
Option Strict Off
Option Explicit On

Imports System.IO
Imports belmemex

Partial Public Class clsImportExport
	
    ''' <summary>
    ''' Returns True once the merge and its follow-up steps finish, and False after showing a
    ''' warning if any step throws. The progress form is optional, and every use of it is guarded by
    ''' a null check.
    ''' </summary>
    Public Function belmemexSingleAssetMerge(ByRef asset_merge_dataset As DataSet, Optional ByRef progress_bar_container As FormImportExportProgress = Nothing, Optional ByVal refresh_windows As Boolean = True) As Boolean

        Dim assetMgrComp = _ui.getComponentRef("AssetManager")
        ' Converts the current UTC time with the shared date helper and appends a fixed suffix.
        ' The result is the single timestamp handed to MergeTest for the whole merge.
        Dim updatetime As String = Global.belmemex.util.General.convertTestDateTime(CStr(Now().ToUniversalTime), 0) & "-000000000"

        Dim from_asset_org_site As String
        Dim from_asset_uuid As String
        Dim to_asset_org_site As String
        Dim to_asset_uuid As String
        Dim from_as_db_site As String
        Dim from_as_db_id As Integer
        Dim to_as_db_site As String
        Dim to_as_db_id As Integer
        Dim from_as_type_code As Integer
        Dim to_as_type_code As Integer
        Dim to_segment_site As String
        Dim to_segment_uuid As String

        ' Starts at -1 and is passed to the event query. Its value after that call becomes the
        ' progress bar maximum.
        Dim flagShowImportProgress As Integer = -1

        Try
            If progress_bar_container IsNot Nothing Then progress_bar_container.setupDisplayImportForm()


            ' Only the first row of "Merge" is read, and each item is implicitly converted to the
            ' variable's type. If the table has no rows or is missing a column, the exception
            ' falls to the Catch and the method returns False.
            With asset_merge_dataset.Tables("Merge").Rows(0)
                to_asset_org_site = .Item("to_Asset_Org_Site")
                to_asset_uuid = .Item("to_Asset_UUID")
                to_as_db_site = .Item("to_as_db_site")
                to_as_db_id = .Item("to_as_db_id")
                to_as_type_code = .Item("to_as_type_code")
                to_segment_site = .Item("to_segment_site")
                to_segment_uuid = .Item("to_segment_uuid")
                from_asset_org_site = .Item("from_Asset_Org_Site")
                from_asset_uuid = .Item("from_Asset_UUID")
                from_as_db_site = .Item("from_as_db_site")
                from_as_db_id = .Item("from_as_db_id")
                from_as_type_code = .Item("from_as_type_code")
            End With

            _pdo.getTestEventsByAssetList(from_asset_org_site, from_asset_uuid,,,,,,, True, flagShowImportProgress)

            If progress_bar_container IsNot Nothing Then
                progress_bar_container.Text = Global.belmemex.util.MultiLang.Translate("Single Asset Merge - In Progress")
                progress_bar_container.ProgressBar.Minimum = 0
                progress_bar_container.ProgressBar.Maximum = flagShowImportProgress
                Application.DoEvents()

            End If

            ' The tests are moved first. The source asset is cleaned up only after the merge
            ' returns, and catch-up then runs on the target asset.
            MergeTest(from_asset_org_site, from_asset_uuid, to_asset_org_site, to_asset_uuid, updatetime, progress_bar_container)

            cleanUpFailedImport(from_asset_org_site, from_asset_uuid)

            runAssetByAssetCatchUp(to_asset_org_site, to_asset_uuid)


            If progress_bar_container IsNot Nothing Then
                progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Maximum
                progress_bar_container.lblMessage.Text = Global.belmemex.util.MultiLang.Translate("Complete!")
                Application.DoEvents()
                pause(1000)
                progress_bar_container.Hide()
            End If

            ' Carries the target asset and segment so that the asset manager reloads, selects and
            ' switches to the merged target rather than the source.
            Dim dummySegmentAssetInfo = New Global.belmemex.util.methodInterfaceObjects.SegmentAndAssetInfo()
            dummySegmentAssetInfo.AssetOrgSite = to_asset_org_site
            dummySegmentAssetInfo.AssetUUID = to_asset_uuid
            dummySegmentAssetInfo.SegmentSite = to_segment_site
            dummySegmentAssetInfo.SegmentUUID = to_segment_uuid
            dummySegmentAssetInfo.updateSelections = True

            ' When refresh_windows is False, the three asset manager calls and the completion
            ' message are skipped. The progress form has already been hidden above in either case.
            If refresh_windows Then

                assetMgrComp.methodInterface("ReloadFolderAndDisplayAsset", dummySegmentAssetInfo)
                assetMgrComp.methodInterface("updateAssetActiveSelections", dummySegmentAssetInfo)
                assetMgrComp.methodInterface("AssetChange", dummySegmentAssetInfo)

                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Complete."), Global.belmemex.util.MultiLang.Translate("Single Asset Merge"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Unexpected problems, Please try again."), Global.belmemex.util.MultiLang.Translate("Single Asset Merge"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            If progress_bar_container IsNot Nothing Then progress_bar_container.Hide()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Does nothing for an empty list. Otherwise it writes eac_agent, and then the eac rows those
    ''' agents reference, each as a .pdd schema file and a .pdx data file in the temp folder.
    ''' Because the file names are fixed, each call replaces the previous export.
    ''' </summary>
    Public Sub exportEACAgentTables(ByVal eac_agent_list As List(Of String))

        If eac_agent_list.Count > 0 Then
            Dim fileFullPath As String
            Dim tableWhereClause As String
            Dim eac_agent_dataset As DataSet

            ' Builds a quoted IN list with embedded single quotes doubled. For example, {"a",
            ' "b'c"} gives: where agent_uuid in ('a','b''c').
            tableWhereClause = "where agent_uuid in ("
            For numIndex = 0 To eac_agent_list.Count - 1
                tableWhereClause = tableWhereClause & "'" & Replace(eac_agent_list(numIndex), "'", "''") & "'"
                If numIndex < eac_agent_list.Count - 1 Then
                    tableWhereClause = tableWhereClause & ","
                End If
            Next
            tableWhereClause = tableWhereClause & ")"

            Try

                eac_agent_dataset = _pdo.getTableDataList("eac_agent", False, tableWhereClause)
                fileFullPath = GetTempFileFullPath("Export_eac_agent.pdd")
                eac_agent_dataset.WriteXmlSchema(fileFullPath)
                ' The data file takes the schema file's path with the extension swapped, so each
                ' table's pair sits side by side.
                fileFullPath = fileFullPath.Replace(".pdd", ".pdx")
                eac_agent_dataset.WriteXml(fileFullPath)

                tableWhereClause = "where uuid in ("
                ' The second query is keyed on the eac_uuid of every exported agent row. If no
                ' agent rows came back, the clause ends up as "where uuid in ()".
                For Index = 0 To eac_agent_dataset.Tables(0).Rows.Count - 1
                    With eac_agent_dataset.Tables(0).Rows(Index)
                        tableWhereClause = tableWhereClause & "'" & Replace(.Item("eac_uuid").ToString, "'", "''") & "'"
                    End With
                    If Index < eac_agent_dataset.Tables(0).Rows.Count - 1 Then
                        tableWhereClause = tableWhereClause & ","
                    End If
                Next
                tableWhereClause = tableWhereClause & ")"

                eac_agent_dataset = New DataSet()
                eac_agent_dataset = _pdo.getTableDataList("eac", False, tableWhereClause)
                fileFullPath = GetTempFileFullPath("Export_eac.pdd")
                eac_agent_dataset.WriteXmlSchema(fileFullPath)
                fileFullPath = fileFullPath.Replace(".pdd", ".pdx")
                eac_agent_dataset.WriteXml(fileFullPath)

            Catch ex As Exception
                ' Any failure in a query or file write is passed on to the caller.
                Throw ex
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Joins a bare file name to the folder returned by TempDir. The same name always maps to the
    ''' same path.
    ''' </summary>
    Public Function GetTempFileFullPath(ByVal file_name As String) As String
        Dim tempFolder = TempDir()

        Return Path.Combine(tempFolder, file_name)

    End Function

    ''' <summary>
    ''' Requires a non-null progress form, because it is used without a check. Cancelling the
    ''' settings dialog returns before the form is touched. Each later failure shows its own message
    ''' and leaves the progress form as it is.
    ''' </summary>
    Public Sub MIT1020Import(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal asset_name As String, ByVal file_path As String, ByRef progress_bar_container As FormImportExportProgress)
        Dim SectionID As Integer
        Dim LocationID As Integer
        Dim TechClassName As String
        ' Saved below as TechClassId. It matches the tech class '1' filter used in the over-range
        ' lookup.
        Dim tech_class = 1
        Dim FormDataImportSettings = New FormDataImportSettings()

        With FormDataImportSettings
            .pdo = _pdo
            .AssetOrgSite = asset_org_site
            .AssetUUID = asset_uuid
            .FormIntialize()

            .ShowDialog()

            ' The chosen section, location and tech class are copied out before the dialog is
            ' disposed, since they are needed for the save row.
            If .IsOK Then
                SectionID = .SectionID
                LocationID = .LocationID
                TechClassName = .TechClassName

                .Dispose()
            Else
                .Dispose()
                Return
            End If
        End With

        progress_bar_container.ProgressBar.Maximum = 100
        progress_bar_container.Text = Global.belmemex.util.MultiLang.Translate("MIT1020 PI Data Import Progress")
        progress_bar_container.lblMessage.Text = Global.belmemex.util.MultiLang.Translate("Importing MIT1020 PI Data.....")
        Application.DoEvents()

        ' Declared as Object, so Separator, LoadCSV, CSVDataSet and SaveAsCSV are resolved at run
        ' time.
        Dim clsCSVData As Object = New clsCSVData()
        Dim csv_data_dataset As DataSet

        Try
            clsCSVData.Separator = ","
            clsCSVData.TextQualifier = """"
            clsCSVData.LoadCSV(file_path, True)

            csv_data_dataset = clsCSVData.CSVDataSet

            progress_bar_container.ProgressBar.Value = 10
            Application.DoEvents()
        Catch ex As Exception
            '- Can't load the PI data 
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Invalid import file."), Global.belmemex.util.MultiLang.Translate("PI Data Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try

        '** check whether test data exist in selected asset or not 
        Dim asset_name_exist = ""
        ' Passes test type 2, the same TestTypeId that is saved below. The out parameter supplies
        ' the asset name shown in the prompt, and answering No ends the import.
        If CheckIsMIT1020TestDataExist(csv_data_dataset, 2, asset_name_exist) Then
            If MessageBox.Show(util.MultiLang.TranslateFormat("The PI data already exist in Asset - {0}. Do you want to continue?", asset_name_exist), util.MultiLang.Translate("Megger MIT1020 Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        End If

        Dim testResult(,) As String = Nothing
        Dim test_completed As Integer
        Dim charge_voltage As Integer
        Dim getTestResultStr As String = ""

        ' On failure a message is shown only when an error text came back. The builder shows its
        ' own message on exceptions and leaves the text empty, so the user sees one message either
        ' way.
        If Not BuildMIT1020TestResult(testResult, csv_data_dataset, test_completed, charge_voltage, getTestResultStr) Then
            If getTestResultStr <> "" Then
                MessageBox.Show(getTestResultStr, util.MultiLang.Translate("Megger MIT1020 Import"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        End If

        progress_bar_container.ProgressBar.Value = 30
        Application.DoEvents()

        ' create status and index
        Dim PIDataStatus = 1
        Dim DADataStatus = 1
        Dim PILCStatus = 1
        Dim DALCStatus = 1
        Dim DARatio As Single = 0.0
        Dim PIIndex As Single = 0.0

        Dim over_range_dataset As DataSet = _pdo.getMlocOverRangeList
        ' Looks up the over-range row for the fixed tech class, tech type and mloc type at this
        ' charge voltage. For example, a voltage of 500 adds "ref_value = '500'" to the filter.
        Dim overRangeValue = over_range_dataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '6' And belmemex_mloc_type_id = '56' And ref_value = '" & charge_voltage & "'")
        ' Without an over-range row for this charge voltage the import stops. The first match
        ' supplies all four values.
        If overRangeValue.Length = 0 Then
            MessageBox.Show(util.MultiLang.Translate("Invalid import file."), util.MultiLang.Translate("PI Data Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim ovr_value As Integer = overRangeValue(0)("ovr_value" & "")
        Dim plot_value As Integer = overRangeValue(0)("plot_value" & "")
        Dim belmemex_mloc_ovr_id As Integer = overRangeValue(0)("belmemex_mloc_ovr_id" & "")
        Dim belmemex_mloc_type_id As Integer = overRangeValue(0)("belmemex_mloc_type_id" & "")

        ' The statuses are decided from the raw readings, including any ">" entries, because
        ' over-range values are only replaced after this point.
        clsCalc.PIDAStatusCheck(testResult, ovr_value, test_completed, PIDataStatus, DADataStatus)

        If (DADataStatus = 0) Then ' 0 is good
            DARatio = clsCalc.CalcDARatio(testResult)
            DALCStatus = 0
        End If

        If (PIDataStatus = 0) Then ' 0 is good
            PIIndex = clsCalc.CalcPIIndex(testResult)
            PILCStatus = 0
        End If

        ' save PI data
        Dim asset_ds As DataSet = New DataSet()
        asset_ds.Tables.Add("PIParams")
        asset_ds.Tables("PIParams").Columns.Add("PIDataStatus")
        asset_ds.Tables("PIParams").Columns.Add("DADataStatus")
        asset_ds.Tables("PIParams").Columns.Add("PILCStatus")
        asset_ds.Tables("PIParams").Columns.Add("DALCStatus")
        asset_ds.Tables("PIParams").Columns.Add("PIIndex")
        asset_ds.Tables("PIParams").Columns.Add("DARatio")

        asset_ds.Tables("PIParams").Columns.Add("AssetOrgSite")
        asset_ds.Tables("PIParams").Columns.Add("AssetID")
        asset_ds.Tables("PIParams").Columns.Add("AssetUUID")
        asset_ds.Tables("PIParams").Columns.Add("AssetSectionId")
        asset_ds.Tables("PIParams").Columns.Add("TechClassName")
        asset_ds.Tables("PIParams").Columns.Add("TechClassId")
        asset_ds.Tables("PIParams").Columns.Add("TestLocationID")
        asset_ds.Tables("PIParams").Columns.Add("TestTypeId")
        asset_ds.Tables("PIParams").Columns.Add("ChargeVoltage")
        asset_ds.Tables("PIParams").Columns.Add("TestCompleted")
        asset_ds.Tables("PIParams").Columns.Add("UnitID")
        asset_ds.Tables("PIParams").Columns.Add("AgentName")

        Dim saveRow As DataRow

        saveRow = asset_ds.Tables("PIParams").NewRow
        saveRow("PIDataStatus") = PIDataStatus
        saveRow("DADataStatus") = DADataStatus
        saveRow("PILCStatus") = PILCStatus
        saveRow("DALCStatus") = DALCStatus
        saveRow("PIIndex") = PIIndex
        saveRow("DARatio") = DARatio
        saveRow("AssetOrgSite") = asset_org_site
        saveRow("AssetUUID") = asset_uuid
        saveRow("AssetSectionId") = SectionID
        saveRow("TechClassName") = TechClassName
        saveRow("TechClassId") = tech_class
        saveRow("TestLocationID") = LocationID
        saveRow("TestTypeId") = 2
        saveRow("ChargeVoltage") = charge_voltage
        saveRow("TestCompleted") = test_completed
        saveRow("UnitID") = 123
        ' The agent name comes from the current UI selection, not from the CSV.
        saveRow("AgentName") = _ui.activeSelection.agent.agent_name

        asset_ds.Tables(0).Rows.Add(saveRow)

        progress_bar_container.ProgressBar.Value = 30
        Application.DoEvents()

        progress_bar_container.ProgressBar.Value = 50
        Application.DoEvents()

        '  replace over-range readings (">" or above the over-range value) with the plot value
        For index = 0 To test_completed - 1
            If InStr(testResult(0, index), ">") > 0 Then
                testResult(0, index) = plot_value
            Else
                If CDbl(testResult(0, index)) > ovr_value Then
                    testResult(0, index) = plot_value
                End If
            End If
        Next

        Dim clsSaveData = New clsSaveData
        clsSaveData.setUiRef(_ui)
        clsSaveData.setPDORef(_pdo)

        '- Depend on test_completed to save
        Dim dateGMTImport As String = ""
        ' dateGMTImport starts empty and is filled by the save. If the save fails a warning is
        ' shown, but the method goes on and still stamps the CSV.
        If Not clsSaveData.SavePIDATest(testResult, asset_ds, dateGMTImport) Then
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Cannot save PI data"), Global.belmemex.util.MultiLang.Translate("PI Data Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        progress_bar_container.ProgressBar.Value = 70
        Application.DoEvents()

        Dim csv_data_dataset2 As DataSet
        ' Reads the dataset from the loader again so the import stamp can be written onto the
        ' loaded CSV table.
        csv_data_dataset2 = clsCSVData.CSVDataSet

        Try

            ' Adds any missing stamp columns, fills them on the first row only, and writes the
            ' table back over the source file. Errors are swallowed, and the Finally block shows
            ' the completion message whether or not the write succeeded.
            If Not csv_data_dataset2.Tables(0).Columns.Contains("LastGMTImport") Then
                csv_data_dataset2.Tables(0).Columns.Add("LastGMTImport")
            End If
            If Not csv_data_dataset2.Tables(0).Columns.Contains("Asset_Org_Site") Then
                csv_data_dataset2.Tables(0).Columns.Add("Asset_Org_Site")
            End If
            If Not csv_data_dataset2.Tables(0).Columns.Contains("Asset_UUID") Then
                csv_data_dataset2.Tables(0).Columns.Add("Asset_UUID")
            End If
            If Not csv_data_dataset2.Tables(0).Columns.Contains("Asset_Name") Then
                csv_data_dataset2.Tables(0).Columns.Add("Asset_Name")
            End If
            csv_data_dataset2.Tables(0).Rows(0).Item("LastGMTImport") = dateGMTImport
            csv_data_dataset2.Tables(0).Rows(0).Item("Asset_Org_Site") = asset_org_site
            csv_data_dataset2.Tables(0).Rows(0).Item("Asset_UUID") = asset_uuid
            csv_data_dataset2.Tables(0).Rows(0).Item("Asset_Name") = asset_name
            clsCSVData.Separator = ","
            clsCSVData.SaveAsCSV(file_path)
        Catch ex As Exception
        Finally
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("PI data import completed"), Global.belmemex.util.MultiLang.Translate("PI Data Import"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        progress_bar_container.ProgressBar.Value = 100
        progress_bar_container.lblMessage.Text = Global.belmemex.util.MultiLang.Translate("Completed.")
        Application.DoEvents()
        pause(500)


    End Sub

    ''' <summary>
    ''' Returns False with an error text when the rows are not all P.I. tests or not all at the
    ''' first row's voltage. Returns False with an empty text, after its own message, when any step
    ''' throws, for example on a file with no rows. On success it fills a 2 x 120 reading array and
    ''' reports how many slots were filled.
    ''' </summary>
    Private Function BuildMIT1020TestResult(ByRef test_results(,) As String, ByRef csv_data_dataset As DataSet, ByRef test_completed As Integer, ByRef charge_voltage As Integer, ByRef error_string As String) As Boolean
        Try
            Dim testRows As DataRow()
            Dim TotalRowCountBefore As Integer
            Dim TotalRowCountAfter As Integer
            TotalRowCountBefore = csv_data_dataset.Tables(0).Rows.Count
            testRows = csv_data_dataset.Tables(0).Select("TESTTYPE = 'P.I.'")
            TotalRowCountAfter = testRows.Length

            If TotalRowCountBefore <> TotalRowCountAfter Then
                error_string = util.MultiLang.TranslateFormat("Mismatching P.I. Tests exists on this file.{0}Please check the time and try again", Environment.NewLine)
                Return False
            End If

            ' The first row sets the charge voltage. Every row must carry that same INITIALVOLTAGE
            ' for the counts to match.
            charge_voltage = CInt(csv_data_dataset.Tables(0).Rows(0)("INITIALVOLTAGE"))
            testRows = csv_data_dataset.Tables(0).Select("INITIALVOLTAGE = " & charge_voltage)
            TotalRowCountAfter = testRows.Length

            If TotalRowCountBefore <> TotalRowCountAfter Then
                error_string = util.MultiLang.TranslateFormat("Mismatching Voltage Tests exists on this file.{0}Please check the time and try again", Environment.NewLine)
                Return False
            End If

            For Each r As DataRow In csv_data_dataset.Tables(0).Rows
                ' Invalid OHMS cells are set to 0 in the dataset itself. The rows already selected
                ' are the same objects, so they see the change.
                If r("OHMS") = "nvalid" Then
                    r("OHMS") = 0
                End If
            Next

            Dim test_length_in_seconds As Integer = 600
            ' 600 / 5.0 gives 120. ReDim (1, 119) then makes two rows of 120 slots, which matches
            ' the cap of 120 in the loop below.
            Dim reading_frequency_in_seconds As Integer = test_length_in_seconds / 5.0
            ReDim test_results(1, reading_frequency_in_seconds - 1)

            Dim IndexCount As Integer = 0
            ' The expected elapsed time starts at 00:00:05, formatted the same way as the ELAPSEDT
            ' text so the two can be compared as strings.
            Dim currTime As DateTime = CDate("00:00:05")
            Dim checkTime As String = Format(currTime, "HH:mm:ss")

            For Each row As DataRow In testRows

                If IndexCount >= 120 Then
                    Exit For
                End If
                ' A row is taken only when its ELAPSEDT equals the next expected 5-second mark.
                ' For example, rows at 00:00:05, 00:00:07 and 00:00:10 fill two slots. Once a mark
                ' is missing, the expected time stops advancing, so no later row matches.
                If checkTime = row("ELAPSEDT") Then
                    test_results(0, IndexCount) = row("OHMS")
                    test_results(1, IndexCount) = row("OHMS")
                    currTime = DateAdd(DateInterval.Second, 5, currTime)
                    checkTime = Format(currTime, "HH:mm:ss")
                    IndexCount = IndexCount + 1

                End If
            Next

            ' test_completed is the number of consecutive 5-second readings found from the start,
            ' between 0 and 120.
            test_completed = IndexCount

            Return True

        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Invalid import file."), Global.belmemex.util.MultiLang.Translate("PI Data Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Renames asset_UUID to UUID when present before passing the dataset to insertRawAsset. The
    ''' rename changes the caller's dataset, and any error is passed on to the caller.
    ''' </summary>
    Private Sub insertAsset(ByRef asset_dataset As DataSet)
        Try

            If asset_dataset.Tables("asset").Columns.Contains("asset_UUID") Then
                asset_dataset.Tables("asset").Columns("asset_UUID").ColumnName = "UUID"
            End If

            _pdo.insertRawAsset(asset_dataset)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Renames three columns of drive_on_asset when they exist: voltage to stator_voltage,
    ''' max_speed to stator_min_frequency, and max_frequency to stator_max_frequency. A missing
    ''' table or column is skipped, and any exception is swallowed.
    ''' </summary>
    Private Sub updateDriveOnAssetTable(ByRef asset_dataset As DataSet)
        'drive_on_asset 
        Try
            Dim drive_on_asset_label = "drive_on_asset"

            If asset_dataset.Tables.Contains(drive_on_asset_label) = True Then
                If asset_dataset.Tables(drive_on_asset_label).Columns.Contains("voltage") Then
                    asset_dataset.Tables(drive_on_asset_label).Columns("voltage").ColumnName = "stator_voltage"
                End If
                If asset_dataset.Tables(drive_on_asset_label).Columns.Contains("max_speed") Then
                    asset_dataset.Tables(drive_on_asset_label).Columns("max_speed").ColumnName = "stator_min_frequency"
                End If
                If asset_dataset.Tables(drive_on_asset_label).Columns.Contains("max_frequency") Then
                    asset_dataset.Tables(drive_on_asset_label).Columns("max_frequency").ColumnName = "stator_max_frequency"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class

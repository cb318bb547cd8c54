Imports belmemex.util
Imports FarPoint.Win.Spread

Namespace belmemex.assetmanager
''' <summary>
''' What the three test-history windows (FormTestHistory, FormEACTestHistory, TestHistoryForm) do
''' alike on the test the user chose (activeSelection.testHistory): baseline, delete, graph and the
''' report header of a print.
''' </summary>
Friend Module TestHistoryActions

    ''' <summary>Marks (1) or unmarks (0) the chosen test as baseline of its test type and section.</summary>
    Friend Function SetBaseline(ByVal ui As Object, ByVal pdo As Object, ByVal baseline As Integer) As Boolean
        Dim th = ui.activeSelection.testHistory
        Try
            Return pdo.editTestBaseline(CInt(th.test_type_id), th.asset_org_site, th.asset_UUID, CInt(th.belmemex_as_sect_id), CStr(th.gmt_date_time), baseline)
        Catch ex As Exception
            Debug.DisplayError(ex, "SetBaseline")
            MessageBox.Show(MultiLang.Translate("The baseline could not be changed."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes the chosen test (its test event, found by asset, test type, section and time). True when
    ''' the delete failed (its message already shown), as the windows' callers read it.
    ''' </summary>
    Friend Function DeleteChosenTest(ByVal ui As Object, ByVal pdo As Object) As Boolean
        Dim th = ui.activeSelection.testHistory
        Try
            Dim events As DataSet = pdo.getTestEventEntry(th.asset_UUID)
            Dim gmt As String = CStr(th.gmt_date_time)
            For Each row As DataRow In events.Tables(0).Rows
                If row("test_type_id").ToString = th.test_type_id AndAlso row("belmemex_as_sect_id").ToString = th.belmemex_as_sect_id AndAlso
                   General.convertTestDateTimeStandardFormat(row("gmt_event")) = General.convertTestDateTimeStandardFormat(gmt) Then
                    If pdo.removeTest(row("UUID").ToString) Then Return False
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "DeleteChosenTest")
        End Try
        MessageBox.Show(MultiLang.Translate("Delete Failed."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return True
    End Function

    ''' <summary>The measurement types (belmemex_mloc_type_id of the rows' RowTag) of the rows selected in the sheet.</summary>
    Friend Function SelectedMlocTypeIds(ByVal spread As Object) As List(Of String)
        Dim ids As New List(Of String)
        Dim sheet As SheetView = CType(spread, FpSpread).ActiveSheet
        For Each range In sheet.GetSelections()
            Dim first = Math.Max(0, range.Row)
            For r = first To Math.Min(sheet.RowCount - 1, first + Math.Max(1, range.RowCount) - 1)
                Dim tag = TryCast(sheet.Rows(r).Tag, RowTag)
                If tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(tag.belmemex_mloc_type_id) AndAlso Not ids.Contains(tag.belmemex_mloc_type_id) Then ids.Add(tag.belmemex_mloc_type_id)
            Next
        Next
        Return ids
    End Function

    ''' <summary>
    ''' The header of a printed history (table ReportInfo: Name, Display_Name, Value): the asset, its section, the test and the number of tests;
    ''' with the report's ChartInfo and GraphInfo tables, which the report component requires, empty (a history prints no chart values or scale).
    ''' </summary>
    Friend Function ReportInfo(ByVal ui As Object, ByVal test_count As Integer) As DataSet
        Dim th = ui.activeSelection.testHistory
        Dim ds As New DataSet("ReportInfo")
        Dim t = ds.Tables.Add("ReportInfo")
        t.Columns.Add("Name") : t.Columns.Add("Display_Name") : t.Columns.Add("Value")
        t.Rows.Add("asset_name", MultiLang.Translate("Asset"), th.asset_name)
        t.Rows.Add("asset_location", MultiLang.Translate("Location"), th.asset_location)
        t.Rows.Add("section", MultiLang.Translate("Section"), th.belmemex_as_sect_name)
        t.Rows.Add("test_name", MultiLang.Translate("Test"), th.test_name)
        t.Rows.Add("test_count", MultiLang.Translate("Tests"), test_count.ToString)
        ds.Tables.Add("ChartInfo").Columns.AddRange({New DataColumn("Name"), New DataColumn("Value"), New DataColumn("Display_EU_Type"), New DataColumn("Color")})
        ds.Tables.Add("GraphInfo").Columns.AddRange({New DataColumn("Name"), New DataColumn("Scale_Display_Name"), New DataColumn("Scale")})
        Return ds
    End Function

    ''' <summary>Enables the baseline and delete items of a menu by the agent's rights.</summary>
    Friend Sub SetMenuRights(ByVal ui As Object, ByVal items As ToolStripItemCollection)
        Dim rights = ui.activeSelection.agentrights
        For Each item As ToolStripItem In items
            If item.Text = MultiLang.Translate("Set as Baseline") OrElse item.Text = MultiLang.Translate("Undo as Baseline") Then
                item.Enabled = rights.checkRights(agentRightsEnum.baseline, "")
            ElseIf item.Text = MultiLang.Translate("Delete Test") Then
                item.Enabled = rights.checkRights(agentRightsEnum.delete, "")
            End If
            Dim menu_item = TryCast(item, ToolStripMenuItem)
            If menu_item IsNot Nothing AndAlso menu_item.DropDownItems.Count > 0 Then SetMenuRights(ui, menu_item.DropDownItems)
        Next
    End Sub

    ''' <summary>
    ''' Fills a history sheet from the process layer: the test events of the asset for the tab's test
    ''' type and section (TestHistory.getTestHistoryTestEvents_local, with the additional baseline).
    ''' </summary>
    Friend Function LoadHistoryPackage(ByVal refs As ReferenceObjects, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal right_tab_attribs As belmemexTechSummaryAttribs) As Object
        Dim process_layer As Object = refs.GetComponentRef("ProcessLayer")
        Dim history As Object = process_layer.TestHistory
        ' The alarm levels of the values come from component "Alert Alarm", set on the history as the other callers set it.
        history.setAARef(refs.GetComponentRef("Alert Alarm"))
        Dim package As Object = history.getTestHistoryTestEvents_local(asset_org_site, asset_uuid, right_tab_attribs.belmemex_as_sect_id, right_tab_attribs.test_type_id, "1", "", "", "")
        right_tab_attribs.numberOfTests = package.testEventEntries.Count
        ' The tests' values as the history graph and the in-rush check read them (q_belmemex_test_event_num_data), of the same tests.
        right_tab_attribs.ScalarDataset = refs.Pdo.getBelmeMexTestScalarDataDataSetWithoutTableRelations(asset_org_site, asset_uuid, right_tab_attribs.belmemex_as_sect_id, right_tab_attribs.test_type_id, "", "", "", 1, "1")
        Return package
    End Function
End Module
End Namespace

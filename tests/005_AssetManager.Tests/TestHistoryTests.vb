Imports belmemex.util

''' <summary>The test history of a motor, opened from the site navigator's asset menu, over the power tests saved in the database.</summary>
Public Class TestHistoryTests

    <Fact>
    Public Sub TestHistory_FromTheAssetMenu_ListsTheSavedTestsWithTheirDatesAndValues()
        Using program As New ProgramBehindTheCheck()
            ' Ten more tests, 12/11 to 12/20 at 44 to 80 V: more than a page of ten.
            Dim asset_uuid = NewMotorWithTwoPowerTests(program, Enumerable.Range(11, 10).Select(Function(d) {"2026-12-" & d & " 10:00:00", CStr(d * 4)}).ToArray())
            ' Its horsepower typed in its nameplate.
            program.Exec("update asset_num_data set data_value = 40 where asset_UUID = @uuid and an_type_code = @code", "@uuid", asset_uuid, "@code", program.HorsepowerCode)
            Dim listed As New List(Of String()), counts As New List(Of String), plate As String() = Nothing
            Dim sheet_share As Double
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' Opened ten times over.
                    For open = 1 To 10
                        Dim history = OpenPowerHistory(program)
                        Dim spread As Control = PowerSheet(history)
                        listed.Add(Columns(spread))
                        counts.Add(CType(ProgramBehindTheCheck.Member(history, "numberOfTestsNumLabel"), Label).Text)
                        ' The nameplate column: the motor's items by name, with value and unit.
                        Dim sheet As Object = CType(CType(ProgramBehindTheCheck.Member(history, "PanelNamePlate"), Control).Controls(0).Controls(0), Object).ActiveSheet
                        plate = Enumerable.Range(0, CInt(sheet.RowCount)).Select(Function(r) CStr(sheet.Cells(r, 0).Text) & "=" & CStr(sheet.Cells(r, 1).Text)).Take(2).ToArray()
                        ' The sheet's share of the window the user sees it in.
                        sheet_share = spread.Width * spread.Height / (history.ClientSize.Width * history.ClientSize.Height)
                        ' Back returns to the navigator: the history closes.
                        ProgramBehindTheCheck.Click(history, "btnBack")
                    Next
                End Sub, Function(caption, text) DialogResult.Yes)

            ' Each time, every test in its own column, with its date, time and value.
            Dim tests = {"12/01/2026 10:00:00 41.50", "12/10/2026 10:00:00 43.25"}.Concat(Enumerable.Range(11, 10).Select(Function(d) "12/" & d & "/2026 10:00:00 " & d * 4 & ".00"))
            Assert.Equal(10, listed.Count)
            Assert.All(listed, Sub(columns) Assert.Equal(tests, columns))
            Assert.Equal({"Horsepower=40 HP", "Voltage="}, plate)
            ' The tabs and their sheet fill most of the window, beside the nameplate column and under the button bar.
            Assert.InRange(sheet_share, 0.5, 1.0)
            Assert.Empty(shown)
            ' The count of tests shown, first-last/total.
            Assert.All(counts, Sub(count) Assert.Equal("1-12/12", count))
            Assert.Null(ProgramBehindTheCheck.OpenForm("FormTestHistory"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteTest_TheChosenTestsColumn_IsRemovedFromTheDatabase()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = NewMotorWithTwoPowerTests(program)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim history = OpenPowerHistory(program)
                    ' The first test's column chosen by a click on its header, then Test > Delete, answered Yes.
                    Dim spread As Control = PowerSheet(history)
                    Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", 0, 0), Drawing.Rectangle)
                    ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, 2, 0))
                    TestMenu(history, "Delete")
                End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Equal({"Delete Test?|Are you sure you want to delete this test?", "Delete|The Selected Test has been Deleted"}, shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset", "@asset", asset_uuid)))
            Assert.Equal(0, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and gmt_event = '2026-12-01 10:00:00'", "@asset", asset_uuid)))
        End Using
    End Sub

    <Fact>
    Public Sub ShowTests_TheCheckedViewClickedAgain_StaysChecked()
        Using program As New ProgramBehindTheCheck()
            NewMotorWithTwoPowerTests(program)
            Dim checked As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim history = OpenPowerHistory(program)
                    ' Test > Show Tests > From Last Baseline, the view already checked, clicked again.
                    Dim menu = AllControls(history).OfType(Of MenuStrip)().Single()
                    Dim show_tests = menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Test").DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Show Tests")
                    show_tests.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "From Last Baseline").PerformClick()
                    checked = show_tests.DropDownItems.OfType(Of ToolStripMenuItem)().Where(Function(m) m.Checked).Select(Function(m) m.Text).ToArray()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal({"From Last Baseline"}, checked)
        End Using
    End Sub

    <Fact>
    Public Sub SetAsBaseline_TheChosenTest_IsMarkedBaselineInTheDatabase()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = NewMotorWithTwoPowerTests(program)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim history = OpenPowerHistory(program)
                    ' The first test's column chosen by a click on its header, then Test > Set as Baseline.
                    Dim spread As Control = PowerSheet(history)
                    Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", 0, 0), Drawing.Rectangle)
                    ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, 2, 0))
                    TestMenu(history, "Set as Baseline")
                End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Empty(shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and baseline = 1", "@asset", asset_uuid)))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and baseline = 1 and gmt_event = '2026-12-01 10:00:00'", "@asset", asset_uuid)))
            ' The request leaves the asset's site empty: the row keeps its own.
            Assert.Equal(ProgramBehindTheCheck.SiteCode, CStr(program.Scalar("select asset_org_site from belmemex_test_event where asset_UUID = @asset and baseline = 1", "@asset", asset_uuid)))
        End Using
    End Sub

    <Fact>
    Public Sub PrintPreview_TheHistoryShown_OpensAsItsReport()
        Using program As New ProgramBehindTheCheck()
            NewMotorWithTwoPowerTests(program)
            Dim labels As String() = Nothing
            Dim sheet_drawn As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim history = OpenPowerHistory(program)
                    Dim menu = AllControls(history).OfType(Of MenuStrip)().Single()
                    Dim file_menu = menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text.Replace("&", "") = "File")
                    file_menu.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Print Preview").PerformClick()
                    Application.DoEvents()
                    Dim preview = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType.Name = "FormReportPreview")
                    Dim report = ProgramBehindTheCheck.Member(preview, "Report")
                    labels = report.GetType.GetFields().Where(Function(f) f.FieldType.Name = "Label").Select(Function(f) CStr(CallByName(f.GetValue(report), "Text", CallType.Get))).ToArray()
                    sheet_drawn = CallByName(report, "ImageSpread2", CallType.Get) IsNot Nothing
                    preview.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Contains("Motor 7", labels)
            ' The number of tests is that of the sheet shown (its two tests).
            Assert.Contains("Number of test: 2", labels)
            Assert.True(sheet_drawn)
        End Using
    End Sub

    ''' <summary>
    ''' View > Graph on the motor's line-to-line voltage across its two tests opens the history graph (the voltage's line);
    ''' its File > Print Preview opens the history graph report.
    ''' </summary>
    <Fact>
    Public Sub Graph_TheSelectedValuesOfTwoTests_OpensTheHistoryGraph_AndItsPrintPreview()
        Using program As New ProgramBehindTheCheck()
            NewMotorWithTwoPowerTests(program)
            Dim graphed As String = Nothing
            Dim labels As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim history = OpenPowerHistory(program)
                    Dim sheet = CType(PowerSheet(history), Object).ActiveSheet
                    Dim row As Integer = Enumerable.Range(0, sheet.RowCount).Single(Function(r) CStr(sheet.RowHeader.Cells(r, 0).Text) = "VoltLtLFundRMS1_0")
                    sheet.AddSelection(row, 0, 1, 2)
                    Dim menu = AllControls(history).OfType(Of MenuStrip)().Single()
                    Dim view_menu = menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "View")
                    view_menu.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Graph").PerformClick()
                    Dim graph = ProgramBehindTheCheck.OpenForm("FormHistoryGraph")
                    Dim series = ProgramBehindTheCheck.Member(graph, "c1Chart1").ChartGroups(0).ChartData.SeriesList(0)
                    graphed = series.Label & " " & String.Join(" ", CType(series.Y.CopyDataOut(), Double()))
                    Dim file_menu = AllControls(graph).OfType(Of MenuStrip)().First().Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text.Replace("&", "") = "File")
                    file_menu.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Print Preview").PerformClick()
                    Dim preview = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType.Name = "FormReportPreview")
                    Dim report = ProgramBehindTheCheck.Member(preview, "Report")
                    labels = report.GetType.GetFields().Where(Function(f) f.FieldType.Name = "Label").Select(Function(f) CStr(CallByName(f.GetValue(report), "Text", CallType.Get))).ToArray()
                    preview.Close()
                    graph.Close()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal("VoltLtLFundRMS1_0 41.5 43.25", graphed)
            Assert.Contains("Motor 7", labels)
            Assert.Contains("Number of test: 2", labels)
        End Using
    End Sub

    <Fact>
    Public Sub TestHistory_FromTheAnalystGuisButton_ListsTheSavedTests()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = NewMotorWithTwoPowerTests(program)
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    ProgramBehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
                    ' Its Test History button asks the component for the simplified history of the motor (get_test_history_simple).
                    ProgramBehindTheCheck.RaiseOn(program.Form.SimpleContainer.GetContainerForm().Controls.Find("btnTestHistory", True).Single, "OnClick", EventArgs.Empty)
                    Application.DoEvents()
                    Dim history = ProgramBehindTheCheck.OpenForm("TestHistoryForm")
                    ProgramBehindTheCheck.Click(history, "btnEMAX")
                    ClickTab(history, "Power")
                    listed = Columns(PowerSheet(history))
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal({"12/01/2026 10:00:00 41.50", "12/10/2026 10:00:00 43.25"}, listed)
        End Using
    End Sub

    ''' <summary>
    ''' A report's chart of a saved test, drawn by its component ("1"'s getChartForReport): the test becomes the asset manager's
    ''' test history selection, for a motor with no warning template (lc_aa_tmp_id null) too.
    ''' </summary>
    <Fact>
    Public Sub ChartForReport_OfAMotorWithoutWarningTemplate_SelectsItsTest()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
                    program.Form.getComponentRef("1").methodInterface("getChartForReport", New methodInterfaceObjects.ChartInfoForReport With {
                        .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid, .TestTypeID = "2", .belmemex_as_sect_id = "1", .GraphID = "100201", .GMTTestDateTime = "2026-12-01 10:00:00"})
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal({"Motor 4", "Polarization Index", "1"}, {program.Form.activeSelection.testHistory.asset_name, program.Form.activeSelection.testHistory.test_name, program.Form.activeSelection.testHistory.belmemex_as_type_id})
        End Using
    End Sub

    ''' <summary>
    ''' An EMAX power test as the user takes it on a P-series tester (the board's stand-in, component "EmaxRun"): Test
    ''' Selection on the motor (its power set-up phase to ground), Test, the power window's File > Save Test Data; then the
    ''' motor's test history lists it on its EMAX Power tab, and a double-click on its column opens it in its power window.
    ''' </summary>
    <Fact>
    Public Sub SavedPowerTest_IsListedInTheHistory_AndOpensInItsWindowOnDoubleClick()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, CType(1, agentRightsEnum))
            ' What the check gives for a P-series EMAX (emax.BoardType 214, Modular 0) and the tester start-up finds (the board, matching;
            ' its EMAX finder gives no serial or Z number, so the tester's stay as the program starts them).
            program.Form.activeSelection.AppSecurity = program.Form.Licensing.LicenseDataset
            program.Form.activeSelection.AppSecurity.Tables.Add("emax").Columns.Add("BoardType", GetType(Integer))
            program.Form.activeSelection.AppSecurity.Tables("emax").Rows.Add(214)
            program.Form.activeSelection.TechComponent = New DataSet
            program.Form.activeSelection.TechComponent.Tables.Add("emax").Columns.Add("Modular", GetType(Integer))
            program.Form.activeSelection.TechComponent.Tables("emax").Rows.Add(0)
            program.Form.TesterMatch = True
            ' The log-in's step that hands the data layer the signed-in agent (InitializeLocalPdo), as the save needs it.
            ProgramBehindTheCheck.Invoke(program.Form, "InitializeLocalPdo", AppMode.NetworkDesktop, Nothing)
            program.Pdl.inititializePDO(AppMode.NetworkDesktop, Nothing, Nothing, ProgramFixture.ProgramFolder, StandInToken(CType(ProgramBehindTheCheck.GetField(program, "_server"), SqlServerStandIn.StandInFixture), ProgramBehindTheCheck.DatabaseName))
            Dim asset_uuid = program.NewAsset("Motor 5", program.NewFolder("Line 2"))
            ' The motor's probe, power set-up (60 Hz, CT and PT 1, phase to ground, clockwise, 120 degrees, no missing current) and test location (its measurement locations come with the asset).
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 13, 1, 2, 1, @asset)", "@asset", New Guid(asset_uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each item In {({9, 60}), ({10, 1}), ({11, 1}), ({12, 0}), ({13, 0}), ({14, 0}), ({15, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(asset_uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            program.Exec("insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 13, 1, 2, 1, 1)", "@asset", asset_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            program.Form.getComponentRef("2").loadConfigEmaxXml()
            Dim measured, reopened As String() ' Current 1 to 3 and Voltage 1-2 of the power window
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    ' Test Selection on the EMAX tests, the Power test chosen, Test.
                    program.AssetManager.methodInterface("testSelection", 2)
                    Dim phasor = ProgramBehindTheCheck.OpenForm("FormPowerPhasor")
                    measured = PhasorValues(phasor)
                    CType(CType(phasor, Object).SaveTestDataMenu, ToolStripMenuItem).PerformClick()
                    phasor.Close()
                    ' The motor's test history, its EMAX Power tab; the test's column header double-clicked.
                    program.Form.executeMethod("showTestHistory", "AssetManager")
                    Dim history = ProgramBehindTheCheck.OpenForm("FormTestHistory")
                    ProgramBehindTheCheck.Click(history, "btnEMAX")
                    ClickTab(history, "Power")
                    Dim spread As Control = PowerSheet(history)
                    Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", 0, 0), Drawing.Rectangle)
                    ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, 2, 0))
                    ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 2, 2, 0))
                    reopened = PhasorValues(ProgramBehindTheCheck.OpenForm("FormPowerPhasor"))
                End Sub, Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK),
                Sub(window)
                    If window.GetType.Name <> "FormTestSelection" Then Return
                    Dim list = CType(ProgramBehindTheCheck.Member(window, "ListTestType"), ListBox)
                    list.SelectedIndex = list.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(CallByName(i, "Text", CallType.Get)).Trim = "Power")
                    Application.DoEvents()
                    CType(ProgramBehindTheCheck.Member(window, "ButtonTest"), Button).PerformClick()
                End Sub)

            ' Saved: one test event on the motor (failed before with no serial or Z number set from outside: 'Saving Data Failed', none,
            ' the save's TestDataFiller comparing the tester's Z number "" with 0).
            Assert.Equal({"Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(asset_uuid))))
            ' The board's balanced motor: 20 A on each phase, 460 V line to line (was 0 on phases 2 and 3 and 'Voltage Imbalance is > 30%' once the set-up check had turned phase to ground into 1).
            Assert.Equal({"20.02", "20.02", "20.02", "460.00"}, measured)
            Assert.Equal(measured, reopened)
        End Using
    End Sub

    Private Shared Function PhasorValues(phasor As Form) As String()
        Dim sheet As Object = CType(phasor.Controls.Find("gridPhasor", True).Single, Object).ActiveSheet
        Return {1, 2, 3, 7}.Select(Function(row) CStr(sheet.Cells(row, 1).Text)).ToArray()
    End Function

    Private Shared Sub TestMenu(history As Form, item As String)
        Dim menu = AllControls(history).OfType(Of MenuStrip)().Single()
        Dim test_menu = menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Test")
        test_menu.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = item).PerformClick()
    End Sub

    ''' <summary>Motor 7 in folder Line 2 with two saved power tests (12/01 41.5 V, 12/10 43.25 V) and any more given (date, voltage); its asset UUID.</summary>
    Private Shared Function NewMotorWithTwoPowerTests(program As ProgramBehindTheCheck, ParamArray more_tests As String()()) As String
        ' The window's rights by their numbers (2 baseline, 6 delete test) and by name (its menu items enabled).
        program.GrantRights(agentRightsEnum.procstruct_layout, CType(2, agentRightsEnum), CType(6, agentRightsEnum), agentRightsEnum.delete, agentRightsEnum.baseline)
        Dim folder = program.NewFolder("Line 2")
        Dim asset_uuid = program.NewAsset("Motor 7", folder)
        ' The asset's measurement location of the power test's first result (line-to-line voltage, mloc 87).
        Dim location = program.Location(asset_uuid, 87)
        ' Two power tests (type 13, section 1, EMAX, at the motor control center) with their voltage, as a saved test leaves them.
        For Each test In {({"2026-12-01 10:00:00", "41.5"}), ({"2026-12-10 10:00:00", "43.25"})}.Concat(more_tests)
            program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, baseline, lc_test_status, UUID, agent_uuid, org_agent_site, test_loc_item_id, rstat_type_code) values (@asset, @gmt, 13, 1, @site, 2, 1, 0, 1, @uuid, @agent, @site, 1, 1)",
                         "@asset", asset_uuid, "@gmt", test(0), "@site", ProgramBehindTheCheck.SiteCode, "@uuid", Guid.NewGuid.ToString, "@agent", program.AgentUuid.ToString)
            program.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code) values (@site, @location, @gmt, 0, @value, 'BELMEMEX', 1, 1)",
                         "@site", ProgramBehindTheCheck.SiteCode, "@location", location, "@gmt", test(0), "@value", CDbl(test(1)))
        Next
        Return asset_uuid
    End Function

    ''' <summary>The motor's test history from the site navigator's asset menu, on its Power tab.</summary>
    Private Shared Function OpenPowerHistory(program As ProgramBehindTheCheck) As Form
        Dim navigator = program.OpenNavigatorAtSite()
        ProgramBehindTheCheck.ClickFolder(navigator, "Line 2")
        ProgramBehindTheCheck.AssetMenu(navigator, "Motor 7", "Show Test History")
        Dim history = ProgramBehindTheCheck.OpenForm("FormTestHistory")
        ' It opens on the MCE tests; the EMAX button, then the Power tab of the motor's section: its sheet lists a column a test (date, time, location, values).
        ProgramBehindTheCheck.Click(history, "btnEMAX")
        ClickTab(history, "Power")
        Return history
    End Function

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

    Private Shared Function PowerTabs(history As Form) As TabControl
        Return AllControls(history).OfType(Of TabControl)().Single(Function(t) t.TabPages.Cast(Of TabPage)().Any(Function(p) p.Text = "Power"))
    End Function

    Private Shared Sub ClickTab(history As Form, name As String)
        Dim tabs = PowerTabs(history)
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().Single(Function(p) p.Text = name)
        ProgramBehindTheCheck.RaiseOn(tabs, "OnClick", EventArgs.Empty)
        Application.DoEvents()
    End Sub

    Private Shared Function PowerSheet(history As Form) As Object
        Return AllControls(PowerTabs(history).SelectedTab).Single(Function(c) c.GetType.Name = "FpSpread")
    End Function

    ''' <summary>Each test's column: its date, time and the values shown (blank rows left out).</summary>
    Private Shared Function Columns(spread As Object) As String()
        Dim sheet = spread.ActiveSheet
        Dim tests As New List(Of String)
        For column = 0 To sheet.ColumnCount - 1
            Dim values As New List(Of String) From {sheet.Cells(0, column).Text, sheet.Cells(1, column).Text}
            For row = 3 To sheet.RowCount - 1
                If CStr(sheet.Cells(row, column).Text).Trim <> "" Then values.Add(sheet.Cells(row, column).Text)
            Next
            tests.Add(String.Join(" ", values))
        Next
        Return tests.ToArray
    End Function
End Class

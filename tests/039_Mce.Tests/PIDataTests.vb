Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The PI data viewer on a saved test: the PI test window of component "1" holds three readings as a stopped run
''' leaves them (500 V, the last at the over-range threshold) and saves them as it closes, through the data layer over
''' the SQL stand-in; the test picked in the asset's test history opens in the viewer with its readings in the grid and
''' on the chart. No tester: the readings are the test's own, set as its run sets them.
''' </summary>
Public Class PIDataTests

    Private Const Site As String = "000003F000000001"

    Private Shared Function Member(target As Object, name As String) As Object
        Return target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub PITest_SavedFromItsWindow_ReopensInTheViewerWithItsReadingsAndOverRange()
        Using server As New StandInFixture
            server.CreateDatabaseWithSchema("mce_pi_data")
            Dim exec = Sub(sql As String, args As Object()) StandInScalar(server, "mce_pi_data", sql, args)
            exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", {"@site", Site})
            ' The main program behind its licence check, logged in to the stand-in as MceProgram logs in.
            Dim part As New McePart(Global.belmemex.util.AppMode.NetworkDesktop)
            Dim form As MainForm = part.Form
            form.activeSelection.AppSecurity = New DataSet
            form.activeSelection.AppSecurity.Tables.Add("mce").Columns.Add("Voltage", GetType(Integer))
            form.activeSelection.AppSecurity.Tables("mce").Rows.Add(5000)
            SetField(form, "_openformdata", New OpenFormData(form))
            form.activeSelection.agent.agent_uuid = Guid.NewGuid.ToString
            form.activeSelection.agent.agent_org_site = Site
            form.activeSelection.agent.agent_name = "Tester"
            form.activeSelection.site.site_code = Site
            Dim pdl As Object = form.getComponentRef("PDL")
            pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(server, "mce_pi_data"))
            form.activeSelection.belmemexLogonSiteList = pdl.getSitesList()
            form.ReloadPreferences()

            ' A motor's stator (section 1) with the PI test (type 2).
            Dim uuid As String = NewAssetThroughPdl(pdl, "Motor 2", Site, Guid.NewGuid.ToString.ToUpper)
            exec("insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 2, 1, 1, 1, 1)",
                 {"@asset", uuid, "@site", Site})
            Dim selection = form.activeSelection
            selection.nodeType = "asset"
            selection.asset.asset_UUID = uuid
            selection.asset.asset_org_site = Site
            selection.asset.name = "Motor 2"
            selection.asset.as_db_site = "BELMEMEX"
            selection.asset.as_db_id = "1"
            selection.asset.as_type_code = "1"
            selection.asset.belmemex_as_type_id = 1
            selection.test.belmemex_as_sect_name = "Stator"
            selection.test.belmemex_as_sect_id = 1
            selection.test.test_type_id = 2
            selection.test.belmemex_class_name = "MCE"
            ' What the test selection window hands the PI test: the voltages offered (list 15), the asset's PI voltage and
            ' its test location.
            Dim testSetup As New DataSet
            testSetup.Tables.Add("q_belmemex_ts_list_values").Columns.AddRange({New DataColumn("ts_list_id"), New DataColumn("ts_list_value")})
            testSetup.Tables(0).Rows.Add("15", "500")
            testSetup.Tables.Add("q_belmemex_ts_num_data_by_asset").Columns.AddRange({New DataColumn("belmemex_as_sect_id"), New DataColumn("test_type_id"), New DataColumn("ts_nc_id"), New DataColumn("data_value")})
            testSetup.Tables(1).Rows.Add("1", "2", "15", "500")
            testSetup.Tables.Add("q_belmemex_ts_test_locations_by_asset_id").Columns.AddRange({New DataColumn("belmemex_as_sect_id"), New DataColumn("test_type_id"), New DataColumn("test_loc_item_id")})
            testSetup.Tables(2).Rows.Add("1", "2", "1")
            part.Component.testSelection.test_setup = testSetup
            ' The tester's driver as the program picks it at start-up (P-series here); no tester is reached.
            form.getComponentRef("MCERunNet").Setup()

            Dim grid As New List(Of String)
            Dim points As Double() = Nothing
            Dim ratios As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    form.Show()
                    part.Component.methodInterface("showpolarizationindextest", Nothing)
                    Dim test As Form = Nothing
                    Assert.True(WaitFor(Function()
                                            test = MessageBoxAnswerer.OpenWindows().FirstOrDefault(Function(f) f.GetType.Name = "PITest")
                                            Return test IsNot Nothing AndAlso test.Visible
                                        End Function, 20), "the PI test window did not open")
                    ' As a run stopped after three readings (every 5 s) leaves the window (cancelled, incomplete), on its own thread; then closed.
                    test.BeginInvoke(Sub()
                                         Dim results(1, 119) As Single
                                         results(0, 0) = 1500 : results(0, 1) = 2200 : results(0, 2) = 5000
                                         SetField(test, "_testResults", results)
                                         SetField(test, "_testsCompleted", 3)
                                         For Each status In {"PIDataStatus", "DADataStatus", "PILCStatus", "DALCStatus"}
                                             Dim [property] = test.GetType.GetProperty(status, BindingFlags.Instance Or BindingFlags.NonPublic)
                                             [property].SetValue(test, [Enum].ToObject([property].PropertyType, 1))
                                         Next
                                         SetField(test, "_testEnded", True)
                                         CType(Member(test, "_ButtonTest"), Button).Enabled = False
                                         test.Close()
                                     End Sub)
                    Assert.True(WaitFor(Function() Not test.Visible, 15), "the window did not close")

                    Dim history = form.activeSelection.testhistory
                    history.asset_org_site = Site
                    history.asset_UUID = uuid
                    history.belmemex_as_sect_id = "1"
                    history.belmemex_as_sect_name = "Stator"
                    history.test_type_id = 2
                    history.test_name = "Polarization Index"
                    history.gmt_date_time = Global.belmemex.util.General.convertTestDateTime(StandInScalar(server, "mce_pi_data", "select gmt_event from belmemex_test_event"), 2)
                    part.Component.methodInterface("showpolarizationindexdata", Nothing)
                    Dim viewer As Form = form.MdiChildren.Single(Function(f) f.GetType.Name = "PIData")
                    Dim sheet = CType(Member(viewer, "_DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid.Add(sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text)
                    Next
                    Dim series = CType(Member(viewer, "_Chart"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList(0)
                    points = CType(series.Y.CopyDataOut(GetType(Double)), Double())
                    ratios = {"lblRawDataDA", "lblAveragedDataDA", "lblRawDataPI", "lblAveragedDataPi"}.Select(Function(name) CType(Member(viewer, "_" & name), Label).Text).ToArray
                    viewer.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            Assert.Equal({"Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(2).ToArray)
            ' The readings at 5, 10 and 15 s (15 s over 3 samples, as saved); the third, at 5000 MΩ, shown over range.
            Assert.Equal({"5|1500.000", "10|2200.000", "15|>5000"}, grid.ToArray)
            Assert.Equal({1500.0, 2200.0, 5000.0}, points)
            ' Stopped before 60 s: no DA ratio or PI, both saved as cancelled and so shown.
            Assert.Equal({"User Cancelled", "User Cancelled", "User Cancelled", "User Cancelled"}, ratios)
            CloseProgram(form)
        End Using
    End Sub

End Class

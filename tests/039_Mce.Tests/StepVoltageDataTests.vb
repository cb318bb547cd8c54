Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The step voltage data viewer on a saved test: the step voltage test window of component "1" holds three readings as a
''' run leaves them (two at 500 V, one at 625 V) and saves them as it closes, through the data layer over the SQL stand-in;
''' the test picked in the asset's test history opens in the viewer with its steps. No tester: the readings are the test's
''' own, set as its run sets them.
''' </summary>
Public Class StepVoltageDataTests

    Private Const Site As String = "000003F000000001"

    Private Shared Function Field(target As Object, name As String) As Object
        Return target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    Private Shared Sub SetRunField(target As Object, name As String, value As Object)
        target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    Private Shared Function Values(array As C1.Win.C1Chart.ChartDataArray) As Double()
        Return CType(array.CopyDataOut(GetType(Double)), Double())
    End Function

    <Fact>
    Public Sub StepVoltageTest_SavedFromItsWindow_ReopensInTheViewerWithItsSteps()
        Using server As New StandInFixture
            server.CreateDatabaseWithSchema("mce_step_data")
            Dim exec = Sub(sql As String, args As Object()) StandInScalar(server, "mce_step_data", sql, args)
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
            pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(server, "mce_step_data"))
            form.activeSelection.belmemexLogonSiteList = pdl.getSitesList()
            form.ReloadPreferences()

            ' A motor's stator (section 1) with the step voltage test (type 9).
            Dim uuid As String = NewAssetThroughPdl(pdl, "Motor 9", Site, Guid.NewGuid.ToString.ToUpper)
            exec("insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 9, 1, 1, 1, 1)",
                 {"@asset", uuid, "@site", Site})
            Dim selection = form.activeSelection
            selection.nodeType = "asset"
            selection.asset.asset_UUID = uuid
            selection.asset.asset_org_site = Site
            selection.asset.name = "Motor 9"
            selection.asset.as_db_site = "BELMEMEX"
            selection.asset.as_db_id = "1"
            selection.asset.as_type_code = "1"
            selection.asset.belmemex_as_type_id = 1
            selection.test.belmemex_as_sect_name = "Stator"
            selection.test.belmemex_as_sect_id = 1
            selection.test.test_type_id = 9
            selection.test.belmemex_class_name = "MCE"
            part.Component.testSelection.test_setup = pdl.getTestSetupDatasetByAsset(Site, uuid)

            Dim labels As New List(Of String)
            Dim stepCurrents, stepVoltages, readingCurrents As Double()
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    form.Show()
                    part.Component.methodInterface("showstepvoltagetest", Nothing)
                    Dim window As Form = form.MdiChildren.Single(Function(f) f.GetType.Name = "StepVoltageTest")
                    Dim test As Form = CType(window.GetType.GetProperty("TestForm").GetValue(window), Form)
                    ' Nameplate voltage below 1000 V: 500 to 1000 V by 125 V. Three readings, the third after one step up.
                    SetRunField(test, "_testResults", New Single(,) {{500, 500, 625}, {0.2!, 0.25!, 0.4!}})
                    SetRunField(test, "_testsCompleted", 3)
                    SetRunField(test, "CurrentVoltage", 625)
                    window.Close()
                    Assert.True(window.IsDisposed, "the window did not close")

                    Dim history = form.activeSelection.testhistory
                    history.asset_org_site = Site
                    history.asset_UUID = uuid
                    history.belmemex_as_sect_id = "1"
                    history.belmemex_as_sect_name = "Stator"
                    history.test_type_id = 9
                    history.test_name = "Step Voltage"
                    history.gmt_date_time = Global.belmemex.util.General.convertTestDateTime(StandInScalar(server, "mce_step_data", "select gmt_event from belmemex_test_event"), 9)
                    part.Component.methodInterface("showstepvoltagedata", Nothing)
                    Dim viewer As Form = form.MdiChildren.Single(Function(f) f.GetType.Name = "StepVoltageData")
                    For Each name In {"lblValMotSect", "lblValStart", "lblValFinal", "lblValIncr", "lblValTime"}
                        labels.Add(CType(Field(viewer, "_" & name), Label).Text)
                    Next
                    Dim byVoltage = CType(Field(viewer, "_ChartVoltage"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList(0)
                    stepCurrents = Values(byVoltage.X)
                    stepVoltages = Values(byVoltage.Y)
                    readingCurrents = Values(CType(Field(viewer, "_ChartTime"), C1.Win.C1Chart.C1Chart).ChartGroups(1).ChartData.SeriesList(0).X)
                    viewer.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            Assert.Equal({"Save Test Data|Do you want to save the test data?", "Save Test Data|Step Voltage Save Completed"}, shown.Take(2).ToArray)
            ' The steps: 500 V then 625 V (start 500, increment 125), the current at the end of each; the three readings of 5 s.
            Assert.Equal({"Stator", "500", "625", "125", "15"}, labels.ToArray)
            Assert.Equal({0.25, 0.4}, stepCurrents.Select(Function(v) Math.Round(v, 4)).ToArray)
            Assert.Equal({500.0, 625.0}, stepVoltages)
            Assert.Equal({0.2, 0.25, 0.4}, readingCurrents.Select(Function(v) Math.Round(v, 4)).ToArray)
            CloseProgram(form)
        End Using
    End Sub

End Class

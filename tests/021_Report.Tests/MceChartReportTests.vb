Imports System.IO.Compression
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' A test report that draws an MCE chart, in the main program behind its licence check (every registry component loaded,
''' stand-alone mode: Word templates kept in the program folder; the data layer logged in to the SQL Server stand-in): a PI test saved from component "1"'s PI test window, then
''' Reports > Report Selection..., "Word Report Templates" on the template the Word add-in wrote (its PI graph picture):
''' the report asks component "1" for the chart of the motor's PI test, which selects the test in the asset manager's test
''' history first.
''' </summary>
Public Class MceChartReportTests

    Private Const Site As String = "000003F000000001"

    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub WordReportOfASavedPITestHasThePIChart()
        Dim template As String = WordTemplateTests.TemplateWrittenByTheAddIn()
        Dim saved As String = Path.Combine(Path.GetTempPath(), "021_word_report_pi_chart.docx")
        If File.Exists(saved) Then File.Delete(saved)
        Dim pi As String
        Using server As New StandInFixture
            server.CreateDatabaseWithSchema("report_mce_chart")
            Dim exec = Sub(sql As String, args As Object()) StandInScalar(server, "report_mce_chart", sql, args)
            exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", {"@site", Site})
            Dim form As MainForm = NewMainForm()
            LoadComponents(form)
            PassCheck(form, Global.belmemex.util.AppMode.StandAlone)
            form.activeSelection.AppSecurity = New DataSet
            form.activeSelection.AppSecurity.Tables.Add("mce").Columns.Add("Voltage", GetType(Integer))
            form.activeSelection.AppSecurity.Tables("mce").Rows.Add(5000)
            SetField(form, "_openformdata", New OpenFormData(form))
            ' The signed-in agent, as the database keeps it.
            Dim agent As Guid = Guid.NewGuid
            exec("insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code) values (@agent, 'jdoe', 'Jane', 'Doe', 1)", {"@agent", agent})
            exec("insert into agent (agent_uuid, name, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 1)", {"@agent", agent, "@site", Site})
            form.activeSelection.agent.agent_uuid = agent.ToString
            form.activeSelection.agent.agent_org_site = Site
            form.activeSelection.agent.agent_name = "Tester"
            form.activeSelection.site.site_code = Site
            Dim pdl As Object = form.getComponentRef("PDL")
            pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(server, "report_mce_chart"))
            form.activeSelection.belmemexLogonSiteList = pdl.getSitesList()
            form.ReloadPreferences()

            ' A motor (its warning template that of its type, as the add-asset window sets it) whose stator (section 1) has the
            ' PI test (type 2).
            Dim uuid As String = NewAssetThroughPdl(pdl, "Motor 1", Site, Guid.NewGuid.ToString.ToUpper)
            exec("update asset set lc_aa_tmp_id = 1 where UUID = @asset", {"@asset", uuid})
            exec("insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 2, 1, 1, 1, 1)",
                 {"@asset", uuid, "@site", Site})
            Dim selection = form.activeSelection
            selection.nodeType = "asset"
            selection.setSingleSelectMode()
            selection.asset.asset_UUID = uuid
            selection.asset.asset_org_site = Site
            selection.asset.name = "Motor 1"
            selection.asset.as_db_site = "BELMEMEX"
            selection.asset.as_db_id = "1"
            selection.asset.as_type_code = "1"
            selection.asset.belmemex_as_type_id = 1
            selection.asset.belmemex_as_type_name = "Induction Motor"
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
            Dim mce As Object = form.getComponentRef("1")
            mce.testSelection.test_setup = testSetup
            form.getComponentRef("MCERunNet").Setup()

            Try
                MessageBoxAnswerer.Run(
                    Sub()
                        form.Show()
                        mce.methodInterface("showpolarizationindextest", Nothing)
                        Dim test As Form = Nothing
                        Assert.True(WaitFor(Function()
                                                test = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "PITest")
                                                Return test IsNot Nothing AndAlso test.Visible
                                            End Function, 20), "the PI test window did not open")
                        ' As a completed 10-minute run leaves the window (120 readings, every 5 s), on its own thread; then closed and saved.
                        test.BeginInvoke(Sub()
                                             Dim results(1, 119) As Single
                                             For i As Integer = 0 To 119
                                                 results(0, i) = 1000 + 20 * i
                                                 results(1, i) = results(0, i)
                                             Next
                                             SetField(test, "_testResults", results)
                                             SetField(test, "_testsCompleted", 120)
                                             For Each status In {"PIDataStatus", "DADataStatus", "PILCStatus", "DALCStatus"}
                                                 Dim [property] = test.GetType.GetProperty(status, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                                 [property].SetValue(test, [Enum].ToObject([property].PropertyType, 0))
                                             Next
                                             ' The PI the window calculates at the run's end.
                                             test.GetType.GetMethod("CalcPIIndex", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(test, Nothing)
                                             SetField(test, "_testEnded", True)
                                             CType(ProgramFixture.Member(test, "_ButtonTest"), Button).Enabled = False
                                             test.Close()
                                         End Sub)
                        Assert.True(WaitFor(Function() Not test.Visible, 15), "the window did not close")
                    End Sub,
                    Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
                Assert.Equal(1, CInt(StandInScalar(server, "report_mce_chart", "select count(*) from belmemex_test_event where asset_UUID = @a", "@a", New Guid(uuid))))
                pi = CStr(StandInScalar(server, "report_mce_chart", "select d.data_value from mevent_num_data d inner join meas_location l on d.meas_loc_UUID = l.UUID where l.asset_UUID = @a and l.lc_belmemex_mloc_id = 56", "@a", New Guid(uuid)))

                ' The Word template report of the motor, from the main program's menu command.
                Dim shown = MessageBoxAnswerer.Run(Sub() WordTemplateTests.CreateReportIn(EmaxChartReportTests.ReportSelection(form), template, saved, Sub() Return), Function(caption, text) DialogResult.No)
                Assert.Equal({"Report Saved|View Report?"}, shown)
            Finally
                File.Delete(template)
                CloseProgram(form)
            End Try
        End Using

        ' The template's picture is now the PI chart: its readings' line (the series' red), not the untested motor's image.
        Using package As ZipArchive = ZipFile.OpenRead(saved), stream As New MemoryStream()
            ' The template's PI field (the add-in's PI, measurement location type 56) holds the PI the test saved.
            Using reader As New StreamReader(package.GetEntry("word/document.xml").Open())
                Assert.Contains("<w:t>" & pi & "</w:t>", reader.ReadToEnd())
            End Using
            package.Entries.Single(Function(e) e.FullName.EndsWith(".png")).Open().CopyTo(stream)
            Using picture As New Drawing.Bitmap(stream)
                Dim line As Integer = 0
                For x = 0 To picture.Width - 1
                    For y = 0 To picture.Height - 1
                        Dim c As Drawing.Color = picture.GetPixel(x, y)
                        If c.R > 180 AndAlso c.G < 100 AndAlso c.B < 100 Then line += 1
                    Next
                Next
                Assert.True(line > 50, "the picture holds no chart line")
            End Using
        End Using
    End Sub

End Class

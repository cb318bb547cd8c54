''' <summary>
''' The EMAX Summary of the Report Selection window over a motor with a baseline power test that holds only some of the
''' results of its last power test (an earlier baseline test saved with the line-to-line voltage alone).
''' </summary>
Public Class EmaxSummaryBaselineTests
    Implements IClassFixture(Of ReportDatabase)

    ''' <summary>
    ''' Shared across instances because xUnit builds a new test-class object for each test while the
    ''' fixture lives on; it records which fixture databases already hold this class's rows.
    ''' </summary>
    Private Shared ReadOnly Prepared As New HashSet(Of ReportDatabase)
    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
        ' HashSet.Add returns False for a database already in the set, so the rows go in only once
        ' per fixture even if constructors run on several threads.
        SyncLock Prepared
            If Prepared.Add(db) Then PutInPowerTests()
        End SyncLock
    End Sub

    ''' <summary>
    ''' The power test is later than the baseline, so it is the motor's last power test.
    ''' </summary>
    Private Shared ReadOnly PowerTestTime As New DateTime(2024, 3, 1, 10, 0, 0)
    Private Shared ReadOnly BaselineTime As New DateTime(2023, 9, 1, 10, 0, 0)

    ''' <summary>
    ''' The motor's line and place on the site; its last EMAX power test of the stator with its voltage results (line-to-line
    ''' voltage 9, its imbalance 82, crest factors 78/147/148, harmonic distortions 80/151/152), and an earlier power test marked
    ''' baseline with the line-to-line voltage only.
    ''' </summary>
    Private Sub PutInPowerTests()
        _db.Exec("insert into segment (segment_UUID, user_tag_ident, name, rstat_type_code) select segment_uuid, 'Line 1', 'Line 1', 1 from asset_on_segment where asset_UUID = @a", "@a", _db.AssetUuid)
        _db.Exec("insert into segment_on_site (site_code, segment_UUID, rstat_type_code) select @site, segment_uuid, 1 from asset_on_segment where asset_UUID = @a", "@site", ReportDatabase.SiteCode, "@a", _db.AssetUuid)
        ' Baseline 0 marks this event as the ordinary, last power test, and lc_test_status 1 is
        ' kept the same for both events.
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 13, 1, @site, 2, 0, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", PowerTestTime, "@site", ReportDatabase.SiteCode)
        ' Each pair is a measurement location number and its value; the array's elements are
        ' Object, so the number goes through CInt before use.
        For Each result In {({9, 461.3}), ({82, 1.25}), ({78, 1.4}), ({147, 1.42}), ({148, 1.44}), ({80, 2.1}), ({151, 2.4}), ({152, 2.7})}
            PutInResult(CInt(result(0)), PowerTestTime, result(1))
        Next
        ' The same test type and section with baseline 1 and the earlier time.
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 13, 1, @site, 2, 1, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", BaselineTime, "@site", ReportDatabase.SiteCode)
        ' Only location 9 gets a baseline value, so the baseline lacks the imbalance, crest factor
        ' and distortion results.
        PutInResult(9, BaselineTime, 458.0)
    End Sub

    Private Sub PutInResult(mloc As Integer, tested As DateTime, value As Object)
        ' Each result row is stamped with its test's time; _db.Location supplies the measurement
        ' location UUID for the number.
        _db.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code, lc_belmemex_tech_type_id) values (@site, @uuid, @when, 0, @value, 'BELMEMEX', 1, 1, 2)",
                 "@site", ReportDatabase.SiteCode, "@uuid", _db.Location(mloc), "@when", tested, "@value", value)
    End Sub

    ''' <summary>EMAX Summary: the motor's row still shows its last power test's results.</summary>
    <Fact>
    Public Sub EmaxSummaryShowsTheLastPowerTest_WhenItsBaselineLacksSomeResults()
        Dim html As String = Path.Combine(Path.GetTempPath(), "021_EmaxSummaryBaseline.html")
        ' Removes any earlier export so the assertions read only this run's file.
        If File.Exists(html) Then File.Delete(html)
        ' The answer function replies OK to any message box, and the assertion after the run
        ' requires that none appeared.
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim report As ReportComponent = _db.Component()
                Dim sites As New DataSet
                With sites.Tables.Add("q_belmemex_agent_on_site_list")
                    .Columns.Add("site_code")
                    .Columns.Add("user_tag_ident")
                    .Rows.Add(ReportDatabase.SiteCode, "Plant")
                End With
                report.MainWindow.activeSelection.belmemexLogonSiteList = sites
                ' With UTC, the stored event times are not shifted by the machine's zone.
                report.MainWindow.Components("PDL").TimeZone = TimeZoneInfo.Utc
                report.MainWindow.Components("Alert Alarm") = AlertAlarm(report.MainWindow)
                report.Ref.methodInterface("showreportselection", Nothing)
                ' Single() fails unless the command opened exactly one child window.
                Dim window As Form = report.MainWindow.Children.Single()
                Try
                    Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
                    ' If "EMAX Summary" is missing, IndexOf gives -1, which clears the selection.
                    list.SelectedIndex = list.Items.IndexOf("EMAX Summary")
                    CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                    ' ToArray takes a snapshot because closing a preview changes
                    ' Application.OpenForms while the loop runs.
                    For Each preview As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "FormMultiPageReportPreview").ToArray()
                        Try
                            ' Only the first preview is exported; the report is reached by
                            ' late-bound property access.
                            If Not File.Exists(html) Then CallByName(preview, "Report", CallType.Get).exportHTML(html)
                        Finally
                            preview.Close()
                        End Try
                    Next
                Finally
                    window.Close()
                End Try
            End Sub,
            Function(caption, text) DialogResult.OK)
        Assert.Empty(shown)
        ' A missing file becomes an empty string, so the Contains checks fail plainly.
        Dim written As String = If(File.Exists(html), File.ReadAllText(html), "")
        Assert.Contains("Motor 1", written)
        ' The line-to-line voltage 461.3 is expected with two decimals.
        Assert.Contains("461.30", written)
        Assert.Contains("1.25", written)
        Assert.Contains("1.42", written)
    End Sub

    ''' <summary>The Alert Alarm component from its registry row, as the main program loads it.</summary>
    Private Shared Function AlertAlarm(main_window As MainWindow) As Object
        Dim registry As New Xml.XmlDocument()
        ' The registry XML gives the component's assembly file and class name.
        registry.Load(Path.Combine(ReportComponent.RepoRoot, "016_UI", "Req", "mcegold.xml"))
        Dim row As Xml.XmlNode = registry.SelectSingleNode("/registry/assembly[ComponentName='Alert Alarm']")
        ' GetType with True throws if the class is missing, rather than returning Nothing.
        Dim loaded As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(ReportComponent.ProgramBin, row("ServiceLocation").InnerText)).GetType(row("ClassName").InnerText, True))
        loaded.setUiRef(main_window)
        loaded.setpdoRef(main_window.Components("PDL"))
        loaded.setLocation = ReportComponent.ProgramBin
        Return loaded
    End Function
End Class

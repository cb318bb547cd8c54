''' <summary>
''' Reports of the Report Selection window over a motor whose saved test lacks a reading a report reads: each is picked in
''' the list, previewed with the Preview button, and the preview's document written as HTML and read.
''' </summary>
Public Class ReportMissingReadingTests
    Implements IClassFixture(Of ReportDatabase)

    Private Shared ReadOnly Prepared As New HashSet(Of ReportDatabase)
    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
        SyncLock Prepared
            If Prepared.Add(db) Then
                PutInPowerTestWithoutThirdPhaseCrest()
                PutInRotorTestWithoutThirdPhaseCurrent()
            End If
        End SyncLock
    End Sub

    Private Shared ReadOnly PowerTestTime As New DateTime(2024, 3, 1, 10, 0, 0)

    ''' <summary>
    ''' The motor's line and its place on the site, and an EMAX power test of its stator whose voltage results (line-to-line
    ''' voltage 9, its imbalance 82, crest factors 78/147 and harmonic distortions 80/151/152) lack the third phase's crest
    ''' factor (148).
    ''' </summary>
    Private Sub PutInPowerTestWithoutThirdPhaseCrest()
        _db.Exec("insert into segment (segment_UUID, user_tag_ident, name, rstat_type_code) select segment_uuid, 'Line 1', 'Line 1', 1 from asset_on_segment where asset_UUID = @a", "@a", _db.AssetUuid)
        _db.Exec("insert into segment_on_site (site_code, segment_UUID, rstat_type_code) select @site, segment_uuid, 1 from asset_on_segment where asset_UUID = @a", "@site", ReportDatabase.SiteCode, "@a", _db.AssetUuid)
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 13, 1, @site, 2, 0, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", PowerTestTime, "@site", ReportDatabase.SiteCode)
        For Each result In {({9, 461.3}), ({82, 1.25}), ({78, 1.4}), ({147, 1.42}), ({80, 2.1}), ({151, 2.4}), ({152, 2.7})}
            _db.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code, lc_belmemex_tech_type_id) values (@site, @uuid, @when, 0, @value, 'BELMEMEX', 1, 1, 2)",
                     "@site", ReportDatabase.SiteCode, "@uuid", _db.Location(CInt(result(0))), "@when", PowerTestTime, "@value", result(1))
        Next
    End Sub

    Private Shared ReadOnly RotorTestTime As New DateTime(2024, 4, 2, 11, 0, 0)

    ''' <summary>An EMAX rotor test of the motor's stator whose phase currents (30/129/130) lack the third phase's (130).</summary>
    Private Sub PutInRotorTestWithoutThirdPhaseCurrent()
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 14, 1, @site, 2, 0, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", RotorTestTime, "@site", ReportDatabase.SiteCode)
        For Each result In {({30, 3.15}), ({129, 3.45})}
            _db.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code, lc_belmemex_tech_type_id) values (@site, @uuid, @when, 0, @value, 'BELMEMEX', 1, 1, 2)",
                     "@site", ReportDatabase.SiteCode, "@uuid", _db.Location(CInt(result(0))), "@when", RotorTestTime, "@value", result(1))
        Next
    End Sub

    ''' <summary>EMAX Summary: the rotor test's row is shown, its Delta DB with the first phase's current, and no error.</summary>
    <Fact>
    Public Sub EmaxSummaryShowsARotorTestLackingAPhaseCurrent()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("EMAX Summary", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("3.15", html)
    End Sub

    ''' <summary>EMAX Detail: the power test is shown with the readings it has, its harmonic distortion mean among them, and no error.</summary>
    <Fact>
    Public Sub EmaxDetailShowsAPowerTestLackingAPhaseReading()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("EMAX Detail", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("461.30", html)
        ' The crest factor lacks its third phase: the first phase's 1.40 is shown, not a mean that counts the missing one as 0.
        Assert.Contains("1.40", html)
        Assert.DoesNotContain("0.94", html)
        ' The three phases' harmonic distortion mean, (2.10 + 2.40 + 2.70) / 3.
        Assert.Contains("2.40", html)
    End Sub

    ''' <summary>
    ''' Reports > Report Selection... with the motor selected (and the signed-in agent's sites, as the login leaves them): picks
    ''' the report, presses Preview and writes the preview's document as HTML. Returns the HTML ("" when no preview opened) and
    ''' the message boxes shown (answered OK).
    ''' </summary>
    Private Function RunReport(name As String, ByRef shown As List(Of String)) As String
        Dim html As String = Path.Combine(Path.GetTempPath(), "021_missing_" & String.Concat(name.Where(AddressOf Char.IsLetterOrDigit)) & ".html")
        If File.Exists(html) Then File.Delete(html)
        shown = MessageBoxAnswerer.Run(
            Sub()
                Dim report As ReportComponent = _db.Component()
                Dim sites As New DataSet
                With sites.Tables.Add("q_belmemex_agent_on_site_list")
                    .Columns.Add("site_code")
                    .Columns.Add("user_tag_ident")
                    .Rows.Add(ReportDatabase.SiteCode, "Plant")
                End With
                report.MainWindow.activeSelection.belmemexLogonSiteList = sites
                report.MainWindow.Components("PDL").TimeZone = TimeZoneInfo.Utc
                report.MainWindow.Components("Alert Alarm") = Component("Alert Alarm", report.MainWindow)
                report.Ref.methodInterface("showreportselection", Nothing)
                Dim window As Form = report.MainWindow.Children.Single()
                Try
                    Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
                    list.SelectedIndex = list.Items.IndexOf(name)
                    CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                    For Each preview As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "FormMultiPageReportPreview").ToArray()
                        Try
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
        Return If(File.Exists(html), File.ReadAllText(html), "")
    End Function

    ''' <summary>A component of the registry's plain source, from the program folder, given the main window and the data layer.</summary>
    Private Shared Function Component(name As String, main_window As MainWindow) As Object
        Dim registry As New Xml.XmlDocument()
        registry.Load(Path.Combine(ReportComponent.RepoRoot, "016_UI", "Req", "mcegold.xml"))
        Dim row As Xml.XmlNode = registry.SelectSingleNode("/registry/assembly[ComponentName='" & name & "']")
        Dim loaded As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(ReportComponent.ProgramBin, row("ServiceLocation").InnerText)).GetType(row("ClassName").InnerText, True))
        loaded.setUiRef(main_window)
        loaded.setpdoRef(main_window.Components("PDL"))
        loaded.setLocation = ReportComponent.ProgramBin
        Return loaded
    End Function
End Class

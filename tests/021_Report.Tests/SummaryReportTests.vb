''' <summary>
''' The summary reports of the Report Selection window over the motor of the database: each is picked in the list, previewed
''' with the Preview button, and the preview's document written as HTML and read.
''' </summary>
Public Class SummaryReportTests
    Implements IClassFixture(Of ReportDatabase)

    Private Shared ReadOnly Prepared As New HashSet(Of ReportDatabase)
    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
        SyncLock Prepared
            If Prepared.Add(db) Then
                PutInNameplate()
                PutInPiTest()
                PutInMceTest()
                PutInNote()
            End If
        End SyncLock
    End Sub

    ''' <summary>The motor's line and its place on the site (its nameplate typed in when it was made: voltage, HP, FLA and speed).</summary>
    Private Sub PutInNameplate()
        _db.Exec("insert into segment (segment_UUID, user_tag_ident, name, rstat_type_code) select segment_uuid, 'Line 1', 'Line 1', 1 from asset_on_segment where asset_UUID = @a", "@a", _db.AssetUuid)
        _db.Exec("insert into segment_on_site (site_code, segment_UUID, rstat_type_code) select @site, segment_uuid, 1 from asset_on_segment where asset_UUID = @a", "@site", ReportDatabase.SiteCode, "@a", _db.AssetUuid)
        ' An EMAX power test of the motor's stator: its event and its voltage results (line-to-line voltage 9, its imbalance 82,
        ' the phases' crest factors 78/147/148 and harmonic distortions 80/151/152) at their measurement locations, as the EMAX
        ' test screen saves them.
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 13, 1, @site, 2, 0, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", PowerTestTime, "@site", ReportDatabase.SiteCode)
        For Each result In {({9, 461.3}), ({82, 1.25}), ({78, 1.4}), ({147, 1.42}), ({148, 1.44}), ({80, 2.1}), ({151, 2.4}), ({152, 2.7})}
            PutInResult(CInt(result(0)), PowerTestTime, result(1), 2)
        Next
    End Sub

    ''' <summary>A result at the motor's measurement location of its location id, as the test screens save it.</summary>
    Private Sub PutInResult(mloc As Integer, tested As DateTime, value As Object, tech_type As Integer)
        _db.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code, lc_belmemex_tech_type_id) values (@site, @uuid, @when, 0, @value, 'BELMEMEX', 1, 1, @tech)",
                 "@site", ReportDatabase.SiteCode, "@uuid", _db.Location(mloc), "@when", tested, "@value", value, "@tech", tech_type)
    End Sub

    Private Shared ReadOnly PowerTestTime As New DateTime(2024, 3, 1, 10, 0, 0)

    ''' <summary>A PI test of the motor's stator with its PI (56) and DA (24) results.</summary>
    Private Sub PutInPiTest()
        Dim tested As New DateTime(2024, 2, 1, 9, 0, 0)
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 2, 1, @site, 1, 0, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", tested, "@site", ReportDatabase.SiteCode)
        For Each result In {({56, 4.8}), ({24, 1.6})}
            PutInResult(CInt(result(0)), tested, result(1), 1)
            PutInResult(CInt(result(0)), PiBaselineTime, CDbl(result(1)) + 1, 1)
        Next
        PutInSetUpValue(2, tested, 71, 2, 1000)
        PutInSetUpValue(2, tested, 89, 3, 600)
        ' The stator's baseline PI test (its PI and DA put in above), an earlier one marked baseline, with its Test Voltage.
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 2, 1, @site, 1, 1, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", PiBaselineTime, "@site", ReportDatabase.SiteCode)
        PutInSetUpValue(2, PiBaselineTime, 71, 2, 950)
    End Sub

    Private Shared ReadOnly PiBaselineTime As New DateTime(2023, 6, 5, 9, 0, 0)

    ''' <summary>
    ''' An MCE AC standard test of the motor's stator as the MCE test screen saves it: its resistance (29) and inductance (38)
    ''' and their imbalances (4, 3), resistance (15) and capacitance (88) to ground.
    ''' </summary>
    Private Sub PutInMceTest()
        _db.Exec("insert into belmemex_test_event (UUID, asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) values (@uuid, @a, @when, 5, 1, @site, 1, 0, 1)",
                 "@uuid", Guid.NewGuid, "@a", _db.AssetUuid, "@when", MceTestTime, "@site", ReportDatabase.SiteCode)
        For Each result In {({29, 1.234}), ({38, 12.3}), ({4, 0.85}), ({3, 2.4}), ({15, 550.0}), ({88, 1200.0})}
            PutInResult(CInt(result(0)), MceTestTime, result(1), 1)
        Next
        PutInSetUpValue(5, MceTestTime, 71, 2, 500)
    End Sub

    ''' <summary>A test's set-up value (the test's event values, as the test screens save them, with their unit: 2 volts, 3 seconds).</summary>
    Private Sub PutInSetUpValue(test_type As Integer, tested As DateTime, mloc As Integer, eu As Integer, value As Double)
        _db.Exec("insert into belmemex_test_event_num_data (gmt_event, belmemex_as_sect_id, belmemex_mloc_id, test_type_id, asset_UUID, eu_db_site, eu_db_id, eu_type_code, data_value) values (@when, 1, @mloc, @type, @a, 'BELMEMEX', 1, @eu, @value)",
                 "@when", tested, "@mloc", mloc, "@type", test_type, "@a", _db.AssetUuid, "@eu", eu, "@value", value)
    End Sub

    Private Shared ReadOnly MceTestTime As New DateTime(2024, 1, 15, 8, 0, 0)

    ''' <summary>PI/DA Summary: the motor with its stator section and the PI test's PI and DA.</summary>
    <Fact>
    Public Sub PiDaSummaryShowsTheLastPiTest()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("PI/DA Summary", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("Stator", html)
        Assert.Contains("4.80", html)
        Assert.Contains("1.60", html)
        ' The test's Test Voltage and Duration, its event values with their units.
        Assert.Contains("1000 Volts", html)
        Assert.Contains("600 Seconds", html)
        ' Its baseline PI test's date and Test Voltage.
        Assert.Contains("06/05/2023 09:00:00", html)
        Assert.Contains("950 Volts", html)
    End Sub

    ''' <summary>EMAX Summary: the motor's row with its power test's voltage results.</summary>
    <Fact>
    Public Sub EmaxSummaryShowsTheLastPowerTest()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("EMAX Summary", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("461.30", html)
        Assert.Contains("1.25", html)
        ' The crest factor is the three phases' mean.
        Assert.Contains("1.42", html)
    End Sub

    ''' <summary>EMAX Detail: the motor's block with its stator section and the power test's voltage results.</summary>
    <Fact>
    Public Sub EmaxDetailShowsTheMotorsSectionAndPowerTest()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("EMAX Detail", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("Stator", html)
        Assert.Contains("461.30", html)
        Assert.Contains("1.42", html)
    End Sub

    ''' <summary>Motor Inventory: the motor under its site with its condition and nameplate values.</summary>
    <Fact>
    Public Sub MotorInventoryListsTheMotorsNameplate()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("Motor Inventory", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("Plant", html)
        Assert.Contains("Good", html)
        For Each value In {"460", "50.0", "62.5", "1,780"}
            Assert.Contains(value, html)
        Next
    End Sub

    ''' <summary>Motor Condition Code: the motor under its health level's heading, with its nameplate values.</summary>
    <Fact>
    Public Sub MotorConditionCodeGroupsTheMotorUnderItsHealthLevel()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("Motor Condition Code", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("Good", html)
        Assert.Contains("62.5", html)
    End Sub

    ''' <summary>
    ''' MCE + PI/DA Summary with Notes ticked: the motor's stator with its MCE test's values to ground and imbalances and its
    ''' test voltage, then the motor's last note.
    ''' </summary>
    <Fact>
    Public Sub MceSummaryShowsTheLastMceTest()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("MCE + PI/DA Summary", shown, True)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("Stator", html)
        For Each value In {"550.00", "1,200.00", "0.85", "2.4"}
            Assert.Contains(value, html)
        Next
        ' Test Voltage, the test's event value with its unit.
        Assert.Contains("500 Volts", html)
        ' The notes' report after it: the motor's last note (sp_as_last_msgs).
        Assert.Contains("Bearing noise checked", html)
    End Sub

    ''' <summary>A note on the motor as the notes window saves it: its title, and its text in the message's data (ASCII).</summary>
    Private Sub PutInNote()
        Dim note As Guid = Guid.NewGuid
        _db.Exec("insert into messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code, asset_UUID) values (@uuid, @when, 1, @agent, 1, @text, 'Bearing inspection', 1, @a)",
                 "@uuid", note, "@when", New DateTime(2024, 2, 10, 14, 30, 0), "@agent", _db.AgentUuid, "@text", Text.Encoding.ASCII.GetBytes("Bearing noise checked"), "@a", _db.AssetUuid)
        _db.Exec("insert into asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) values (@a, @uuid, @site, 1)", "@a", _db.AssetUuid, "@uuid", note, "@site", ReportDatabase.SiteCode)
    End Sub

    ''' <summary>Notes History on its own: the selected motor's note with its author, title and text.</summary>
    <Fact>
    Public Sub NotesHistoryShowsTheSelectedMotorsNote()
        Dim shown As List(Of String) = Nothing
        Dim html As String = RunReport("Notes History", shown)
        Assert.Empty(shown)
        Assert.Contains("Motor 1", html)
        Assert.Contains("Jane Doe", html)
        Assert.Contains("Bearing inspection", html)
        Assert.Contains("Bearing noise checked", html)
    End Sub

    ''' <summary>
    ''' Reports > Report Selection... with the motor selected (and the signed-in agent's sites, as the login leaves them): picks
    ''' the report, presses Preview and writes the preview's document as HTML. Returns the HTML ("" when no preview opened) and
    ''' the message boxes shown (answered OK).
    ''' </summary>
    Private Function RunReport(name As String, ByRef shown As List(Of String), Optional with_notes As Boolean = False) As String
        Dim html As String = Path.Combine(Path.GetTempPath(), "021_" & String.Concat(name.Where(AddressOf Char.IsLetterOrDigit)) & ".html")
        Dim notes_html As String = Path.ChangeExtension(html, ".notes.html")
        For Each written In {html, notes_html}
            If File.Exists(written) Then File.Delete(written)
        Next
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
                ' The login's time zone for the data layer's display times, and the Alert Alarm component the summaries rate
                ' their results with, loaded from its registry row as the main program loads it.
                report.MainWindow.Components("PDL").TimeZone = TimeZoneInfo.Utc
                report.MainWindow.Components("Alert Alarm") = Component("Alert Alarm", report.MainWindow)
                report.Ref.methodInterface("showreportselection", Nothing)
                Dim window As Form = report.MainWindow.Children.Single()
                Try
                    Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
                    list.SelectedIndex = list.Items.IndexOf(name)
                    CType(window.Controls.Find("_noteCB", True).Single(), CheckBox).Checked = with_notes
                    CType(window.Controls.Find("ButtonPreview", True).Single(), Button).PerformClick()
                    ' The report's preview, and with the notes box ticked the last notes' preview opened after it.
                    Dim previews As Form() = Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "FormMultiPageReportPreview").ToArray()
                    For i = 0 To previews.Length - 1
                        Try
                            If i < 2 Then CallByName(previews(i), "Report", CallType.Get).exportHTML(If(i = 0, html, notes_html))
                        Finally
                            previews(i).Close()
                        End Try
                    Next
                Finally
                    window.Close()
                End Try
            End Sub,
            Function(caption, text) DialogResult.OK)
        Return If(File.Exists(html), File.ReadAllText(html), "") & If(File.Exists(notes_html), File.ReadAllText(notes_html), "")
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

Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main program behind its licence check (McePart) with its data layer logged in to a database of the
''' SQL Server stand-in (schema 010_pjtConvert/db/MCEGold.sql), and the P-series tester stand-in
''' (out/PSeriesTester) on the serial port that MCERunNet's SerialPortName setting points at.
''' </summary>
Friend NotInheritable Class MceProgram
    Implements IDisposable

    Public Const DatabaseName As String = "mce_tests"
    Public Const SiteCode As String = "000003F000000001"
    ''' <summary>The unit id (Z number) of the P-series tester stand-in (its PSeriesTester.xml).</summary>
    Public Const PSeriesTesterUnitID As String = "27431"
    Public ReadOnly Part As New McePart(Global.belmemex.util.AppMode.NetworkDesktop)
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "mce-program-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _server As New StandInFixture
    Private ReadOnly _tester As Process
    ''' <summary>The commands the tester stand-in received, in order, as it prints them ("> SHORT  < OK").</summary>
    Public ReadOnly TesterCommands As New List(Of String)

    Public Sub New()
        _server.CreateDatabaseWithSchema(DatabaseName)
        Exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", "@site", SiteCode)
        Dim form As MainForm = Part.Form
        ' What the licence gives the MCE: its voltage limit (5000 V: the tester's whole range).
        form.activeSelection.AppSecurity = New DataSet
        form.activeSelection.AppSecurity.Tables.Add("mce").Columns.Add("Voltage", GetType(Integer))
        form.activeSelection.AppSecurity.Tables("mce").Rows.Add(5000)
        SetField(form, "_openformdata", New OpenFormData(form))
        form.activeSelection.agent.agent_uuid = Guid.NewGuid.ToString
        form.activeSelection.agent.agent_org_site = SiteCode
        form.activeSelection.agent.agent_name = "Tester"
        form.activeSelection.site.site_code = SiteCode
        Pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(_server, DatabaseName))
        form.activeSelection.belmemexLogonSiteList = Pdl.getSitesList()
        ' The agent's and the program's preferences, as the program loads them after the login.
        form.ReloadPreferences()

        ' The tester on a pseudo-terminal named COM1 in the test's folder; MCERunNet set up on it.
        Directory.CreateDirectory(Folder)
        Dim link As String = Path.Combine(Folder, "COM1")
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(ProgramFolder, "..", "..", "out", "PSeriesTester", "PSeriesTester.exe") & """ """ & link & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        _tester = Process.Start(start)
        AddHandler _tester.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing AndAlso e.Data.StartsWith("> ") Then SyncLock TesterCommands : TesterCommands.Add(e.Data.Substring(2)) : End SyncLock
        _tester.BeginOutputReadLine()
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        Do Until File.Exists(link) OrElse DateTime.Now > until OrElse _tester.HasExited
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists(link), "the P-series tester stand-in did not start")
        Dim mceRun As Object = form.getComponentRef("MCERunNet")
        Dim settingsType As Type = mceRun.GetType().Assembly.GetType("MCERun.My.MySettings", True)
        Dim settings = CType(settingsType.GetProperty("Default", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings("SerialPortName") = Path.Combine(Folder, "COM{0}")
        ' Component "1"'s commands share one MceInterface for the whole test run: it starts with this program's test
        ' selection and no set-up, as in a started program, not with the one the previous test handed on.
        Part.Component.testSelection.test_setup = Nothing
        Dim commands As Object = Part.TypeOf_("Mce.belmemex.mce.MceInterface").GetMethod("GetInstance", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        commands.setTestSelectionRef = Part.Component.testSelection
        ' The tester's calibration (the shipped default values) as its calibration entered it in the database, and the
        ' component's calibration file brought up to date from there, as a station tester's start does (DataSync).
        Dim calibration As New DataSet("MCECal")
        calibration.ReadXml(Path.Combine(ProgramFolder, "Req", "MCECal.xml"))
        Dim values As DataRow = calibration.Tables(0).Select("TesterID = '0'")(0)
        Array.ForEach(calibration.Tables(0).Select("TesterID <> '0'"), Sub(r) r.Delete())
        values("TesterID") = PSeriesTesterUnitID
        Dim calibrated As DataSet = Pdl.getCalibrationValuesTemplate()
        calibrated.Tables(0).Rows.Add(calibrated.Tables(0).NewRow)
        calibrated.Tables(0).Rows(0)("tester_id") = PSeriesTesterUnitID
        calibrated.Tables(0).Rows(0)("date_calibrated") = values("DATE_TIME")
        calibrated.Tables(0).Rows(0)("data_value") = calibration.GetXml()
        Pdl.createCalibrationValues(calibrated, New DataSet)
        ' (The test windows read the file beside the main program and beside the component's assembly, here two folders.)
        For Each location As String In {ProgramFolder, Path.GetDirectoryName(Part.Component.GetType().Assembly.Location)}
            form.getComponentRef("DataSync").methodInterface("SynchMceCalFileWithDatabase",
                Activator.CreateInstance(Part.TypeOf_("Mce.belmemex.mce.calibraton.MceLocalCalibrationFile"), Path.Combine(location, "Req")))
        Next
        ' The technology's start-up on a tester (TesterStartup): the method its interface file names (the tester's Z number).
        Dim startup As String = form.getStartUpMethodName(Path.Combine(ProgramFolder, "Req", "Mce.xml"))
        Part.Component.methodInterface(startup, Nothing)
    End Sub

    Public ReadOnly Property Pdl As Object
        Get
            Return Part.Form.getComponentRef("PDL")
        End Get
    End Property

    ''' <summary>
    ''' A new motor on a folder of the site, made through the data layer as the add-asset window makes it with its
    ''' nameplate (voltage 460 V, 50 HP, 60 A full load), its own alert/alarm limits and the test location of the test
    ''' type on the section (its test setup), and selected with its section and test type. as_type: 1 the induction
    ''' motor (stator 1), 4 the DC motor (armature 4, field 5).
    ''' </summary>
    Public Function SelectNewAsset(name As String, section_id As Integer, test_type_id As Integer, Optional as_type As Integer = 1) As String
        Dim uuid As String = NewAssetThroughPdl(Pdl, name, SiteCode, Guid.NewGuid.ToString.ToUpper, Nothing,
                                                New Dictionary(Of Integer, Double) From {{98, 460.0}, {96, 50.0}, {115, 60.0}}, as_type, True, True)
        Exec("insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, @type, @section, 1, 1, 1)",
             "@asset", uuid, "@site", SiteCode, "@type", test_type_id, "@section", section_id)
        Dim selection = Part.Form.activeSelection
        selection.nodeType = "asset"
        selection.asset.asset_UUID = uuid
        selection.asset.asset_org_site = SiteCode
        selection.asset.name = name
        selection.asset.as_db_site = "BELMEMEX"
        selection.asset.as_db_id = "1"
        selection.asset.as_type_code = CStr(as_type)
        selection.asset.belmemex_as_type_id = as_type
        selection.asset.lc_health_level_id = "5"
        selection.asset.belmemex_health_name = "Good"
        selection.asset.lc_color_code = "0,128,0"
        selection.test.belmemex_as_sect_name = If(section_id = 4, "Armature", If(section_id = 5, "Field", "Stator"))
        selection.test.belmemex_as_sect_id = section_id
        selection.test.test_type_id = test_type_id
        selection.test.belmemex_class_name = "MCE"
        Return uuid
    End Function

    ''' <summary>The test locations of the motor's tests of the type on its stator as its test history lists them (the process layer's package the history sheets show).</summary>
    Public Function HistoryLocations(uuid As String, test_type_id As Integer) As String()
        Dim history As Object = Part.Form.getComponentRef("ProcessLayer").TestHistory
        history.setAARef(Part.Form.getComponentRef("Alert Alarm"))
        Dim package As Object = history.getTestHistoryTestEvents_local(SiteCode, uuid, "1", CStr(test_type_id), "1", "", "", "")
        Return CType(package.testEventEntries, Collections.IEnumerable).Cast(Of Object).Select(Function(e) CStr(e.testEventDataVal.test_loc_name)).ToArray
    End Function

    ''' <summary>The values shown in the asset's test history for its tests of that type, test by test.</summary>
    Public Function HistoryValues(uuid As String, test_type_id As Integer) As String()
        Dim history As Object = Part.Form.getComponentRef("ProcessLayer").TestHistory
        history.setAARef(Part.Form.getComponentRef("Alert Alarm"))
        Dim package As Object = history.getTestHistoryTestEvents_local(SiteCode, uuid, "1", CStr(test_type_id), "1", "", "", "")
        Return CType(package.testEventEntries, Collections.IEnumerable).Cast(Of Object).SelectMany(Function(e) CType(e.testEventScalarDataVal, Collections.IEnumerable).Cast(Of Object).Select(Function(d) CStr(d.displayText))).ToArray
    End Function

    Public Function Scalar(sql As String, ParamArray name_values() As Object) As Object
        Return StandInScalar(_server, DatabaseName, sql, name_values)
    End Function

    Public Sub Exec(sql As String, ParamArray name_values() As Object)
        Scalar(sql, name_values)
    End Sub

    ''' <summary>
    ''' The tester switched off (its stand-in ended, the port gone): its link is removed too, as the device of an unplugged
    ''' port goes; left, it names a pseudo-terminal number the next one made (another test's tester) takes again.
    ''' </summary>
    Public Sub StopTester()
        If Not _tester.HasExited Then _tester.Kill()
        _tester.WaitForExit(5000)
        File.Delete(Path.Combine(Folder, "COM1"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _tester.HasExited Then _tester.Kill()
        _tester.WaitForExit(5000)
        _tester.Dispose()
        _server.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

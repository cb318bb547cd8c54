''' <summary>
''' The MCE tests' lead check through component MCERunNet as the main program loads it, over the P-series tester
''' stand-in (out/PSeriesTester, on a pseudo-terminal that MCERun's SerialPortName setting points at).
''' </summary>
Public Class TesterTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "mce-pseries-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _tester As Process
    Private ReadOnly _mce As New McePart

    Public Sub New()
        Directory.CreateDirectory(_folder)
        Dim link As String = Path.Combine(_folder, "COM1")
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(ProgramFolder, "..", "..", "out", "PSeriesTester", "PSeriesTester.exe") & """ """ & link & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        _tester = Process.Start(start)
        _tester.BeginOutputReadLine()
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        Do Until File.Exists(link) OrElse DateTime.Now > until OrElse _tester.HasExited
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists(link), "the P-series tester stand-in did not start")
    End Sub

    ''' <summary>MCERunNet set up on the serial port pattern (port 1: the stand-in), as its .config setting would.</summary>
    Private Function Tester(port_pattern As String) As Object
        Dim mceRun As Object = _mce.Form.getComponentRef("MCERunNet")
        Dim settingsType As Type = mceRun.GetType().Assembly.GetType("MCERun.My.MySettings", True)
        Dim settings = CType(settingsType.GetProperty("Default", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings("SerialPortName") = port_pattern
        mceRun.methodinterface("setup", Nothing)
        Return mceRun
    End Function

    Private Function LeadCheck(mceRun As Object, lead As Integer) As Object
        Dim store As Object = Activator.CreateInstance(_mce.TypeOf_("Mce.belmemex.mce.MceTestDataStore"))
        store.Location = _folder
        store.BelmemexAssetSectionId = 4
        store.isPractice = False
        Dim calibration() As Single = New Single(20) {}
        store.CalValue = calibration
        Dim checker As Object = Activator.CreateInstance(_mce.TypeOf_("Mce.belmemex.mce.LeadChecker"), mceRun, store)
        Return checker.TestLead(lead, Nothing)
    End Function

    <Fact>
    Public Sub LeadCheck_OverTheTester_PassesAConnectedLead()
        ' The standard test powers the tester on before it checks the leads.
        Dim mceRun = Tester(Path.Combine(_folder, "COM{0}"))
        Dim port As Short = 1, unit As Short = 0
        Assert.Equal(1S, CShort(mceRun.MCEPowerOn(port, unit, _folder)))

        Dim connected = LeadCheck(mceRun, 1)
        Assert.True(CBool(connected.TestSuccess))
        Assert.Equal("Res. Lead 1", CStr(connected.TestPerformedTitle))
        Assert.Equal("Lead 1 connected", CStr(connected.StatusMessage))

        mceRun.CloseCommport(False)
    End Sub

    <Fact>
    Public Sub StartUp_FindsThePSeriesTester_ByTheUnitIdItAnswersToItsPowerOn()
        ' The technology's start-up in stand-alone mode, as the program's start runs it (TesterStartup), the tester on its port.
        Tester(Path.Combine(_folder, "COM{0}"))
        _mce.Component.methodInterface(_mce.Form.getStartUpMethodName(Path.Combine(ProgramFolder, "Req", "Mce.xml")), Nothing)

        Assert.True(_mce.Form.TesterFound)
        Assert.Equal("27431", CStr(_mce.Form.activeSelection.hardWare.ZNumber))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _tester.HasExited Then _tester.Kill()
        _tester.WaitForExit(5000)
        _tester.Dispose()
        Directory.Delete(_folder, True)
    End Sub
End Class

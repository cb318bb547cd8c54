''' <summary>
''' The CommCheck program's window (Form1 of install/UI/CommCheck.exe) against the simulated M-series tester: the communication
''' tab reads serial number and battery; the diagnostics buttons write their XML results to install/UI/Req and hand them to the
''' viewer (install/UI/iexplore.exe, started from the program folder).
''' </summary>
Public Class CommCheckTests
    ''' <summary>
    ''' Climbs three folders up from the test assembly's own folder into install/UI, so every path
    ''' the tests build points at the installed program and not at the test output; CodeBase is a
    ''' URI, and Uri.LocalPath turns it into a file path.
    ''' </summary>
    Public Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(CommCheckTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"))

    ''' <summary>
    ''' Searches nested controls too, so controls inside tab pages are found; Single throws when the
    ''' name is missing or appears twice, so a renamed control fails the test at once.
    ''' </summary>
    Private Shared Function Control(form As Form, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>Opens the program's window as the program does (its Load connects to the tester) and runs steps on it.</summary>
    Private Shared Function WithForm(steps As Action(Of Form), answer As DialogResult) As List(Of String)
        ' Relative paths inside the program resolve against the working directory, so it must be
        ' the program folder before the form loads.
        Environment.CurrentDirectory = ProgramBin
        Return MessageBoxAnswerer.Run(
            Sub()
                ' LoadFrom resolves the program's own dependencies from its folder, next to
                ' CommCheck.exe.
                Dim program = Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, "CommCheck.exe"))
                Using form As Form = CType(Activator.CreateInstance(program.GetType("CommCheck.Form1", True)), Form)
                    ' Show raises Load, which connects to the tester, and DoEvents pumps the
                    ' pending messages so that startup has finished before any step runs.
                    form.Show()
                    Application.DoEvents()
                    ' Load can close the window itself, as the no-tester test shows, so the steps
                    ' are skipped on a disposed form and Using still disposes an open one.
                    If Not form.IsDisposed Then steps(form)
                End Using
            End Sub,
            Function(caption, text) answer)
    End Function

    Private Shared Sub ClickOnDiagnosticsTab(form As Form, button As String)
        ' Index 1 is the diagnostics tab; its buttons only become selectable once the tab is
        ' shown, and PerformClick raises Click only on a selectable button.
        CType(Control(form, "TabControl1"), TabControl).SelectedIndex = 1
        Application.DoEvents()
        CType(Control(form, button), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub GetSerialNumberShowsTheSerialAndTheBattery()
        Dim serial = "", percent = "", temperature = "", timeLeft = ""
        Dim shown = WithForm(
            Sub(form)
                CType(Control(form, "btnGetSerialNumber"), Button).PerformClick()
                ' The labels are read inside the steps because the form is disposed as soon as
                ' WithForm returns.
                serial = Control(form, "lblSerialNumber").Text
                percent = Control(form, "lblPercentLeft").Text
                temperature = Control(form, "lblTemperature").Text
                timeLeft = Control(form, "lblTimeUntilEmpty").Text
            End Sub, DialogResult.OK)

        Assert.Empty(shown)
        Assert.Equal("20417", serial)
        Assert.Equal("87%", percent)
        Assert.Equal("77 °F", temperature)
        ' The 05:12:00 shown is the same 312 minutes the component tests read as the time to
        ' empty.
        Assert.Equal("05:12:00", timeLeft)
    End Sub

    <Theory>
    <InlineData("btnRtgSelfCheck", "RtgSelfTest")>
    <InlineData("btnSwitchMove", "SwitchMoveTest")>
    <InlineData("btnMceLeadCheck", "MCELeadCheck")>
    <InlineData("btnEmaxSelfTest", "EMaxSelfTest")>
    Public Sub DiagnosticWritesItsPassingResult_AndTheViewerShowsIt(button As String, result As String)
        Dim file As String = Path.Combine(ProgramBin, "Req", result & ".xml")
        ' Deleting an older result makes the load below fail unless this click wrote the file
        ' again.
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim viewed As String = Path.GetTempFileName()
        ' The viewer, started as a child process, inherits this variable; GetTempFileName leaves
        ' the file empty until the viewer writes the path it was given.
        Environment.SetEnvironmentVariable("IEXPLORE_SHOWN", viewed)
        Try
            Dim shown = WithForm(Sub(form) ClickOnDiagnosticsTab(form, button), DialogResult.OK)

            Assert.Empty(shown)
            Dim xml = XDocument.Load(file)
            Assert.Equal(result, xml.Root.Name.LocalName)
            Assert.DoesNotContain(xml.Descendants(), Function(e) CStr(e.Attribute("Result")) = "Fail" OrElse e.Value = "Fail")
            ' The viewer, started on the file, shows the file written.
            Dim until As DateTime = DateTime.Now.AddSeconds(20)
            ' The viewer runs in its own process, so the file is polled every 100 ms for up to 20
            ' s rather than read once.
            Do While IO.File.ReadAllText(viewed) = "" AndAlso DateTime.Now < until
                Threading.Thread.Sleep(100)
            Loop
            Assert.Equal(file, IO.File.ReadAllText(viewed).Trim())
        Finally
            ' The variable is cleared so that viewers started by later tests do not write into a
            ' deleted file.
            Environment.SetEnvironmentVariable("IEXPLORE_SHOWN", Nothing)
            IO.File.Delete(viewed)
        End Try
    End Sub

    <Fact>
    Public Sub ManifestNamesTheTesterSerial()
        Dim file As String = Path.Combine(ProgramBin, "Req", "TesterManifest.xml")
        If IO.File.Exists(file) Then IO.File.Delete(file)

        Dim shown = WithForm(Sub(form) ClickOnDiagnosticsTab(form, "btnManifest"), DialogResult.OK)

        Assert.Empty(shown)
        ' The manifest must carry the same serial 20417 that the communication tab shows.
        Assert.Contains("<szSerialNumberStr>20417</szSerialNumberStr>", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub WithoutATesterTheProgramSaysSoAndCloses()
        ' A uniquely named copy keeps parallel or earlier runs from sharing the edited settings.
        Dim settings As String = Path.Combine(Path.GetTempPath(), "McTesterStandIn-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(settings, IO.File.ReadAllText(Path.Combine(ProgramBin, "Req", "McTesterStandIn.xml")).
                             Replace("<Connected>true</Connected>", "<Connected>false</Connected>"))
        Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", settings)
        Try
            Dim closed As Boolean = False
            Environment.CurrentDirectory = ProgramBin
            ' WithForm is not used because Load here closes the form itself; the loop pumps
            ' messages for up to 10 s until that happens, and a form still open is disposed so it
            ' does not linger.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim program = Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, "CommCheck.exe"))
                    Dim form As Form = CType(Activator.CreateInstance(program.GetType("CommCheck.Form1", True)), Form)
                    form.Show()
                    Dim until As DateTime = DateTime.Now.AddSeconds(10)
                    Do Until form.IsDisposed OrElse DateTime.Now > until
                        Application.DoEvents()
                    Loop
                    closed = form.IsDisposed
                    If Not closed Then form.Dispose()
                End Sub,
                Function(caption, text) DialogResult.Cancel)

            ' Only the part before the first "|" of the single message is compared.
            Assert.Equal("The Tester Is Not Responding", shown.Single().Split("|"c)(0))
            Assert.True(closed)
        Finally
            Environment.SetEnvironmentVariable("MCI_TESTER_STANDIN", Nothing)
        End Try
    End Sub
End Class

''' <summary>
''' Starts the P-series tester stand-in (out/PSeriesTester/PSeriesTester.exe, under mono) on a pseudo-terminal linked in a
''' temporary folder, and points MCERun's setting SerialPortName at it.
''' </summary>
Public NotInheritable Class PSeriesTesterStandIn
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pseries-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _process As Process

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim link As String = Path.Combine(Folder, "COM1")
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(TesterProgram.ProgramBin, "..", "..", "out", "PSeriesTester", "PSeriesTester.exe") & """ """ & link & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        _process = Process.Start(start)
        _process.BeginOutputReadLine()
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        Do Until File.Exists(link) OrElse DateTime.Now > until OrElse _process.HasExited
            Threading.Thread.Sleep(100)
        Loop
        If Not File.Exists(link) Then Throw New InvalidOperationException("The P-series tester stand-in did not start")
    End Sub

    ''' <summary>The setting pattern for the stand-in's port ({0}: the port number; port 1 is the stand-in).</summary>
    Public ReadOnly Property PortPattern As String
        Get
            Return Path.Combine(Folder, "COM{0}")
        End Get
    End Property

    ''' <summary>Sets MCERun's application setting SerialPortName, as the program's .config would.</summary>
    Public Shared Sub SetSerialPortName(mceRun As Object, pattern As String)
        Dim settingsType As Type = mceRun.GetType().Assembly.GetType("MCERun.My.MySettings", True)
        Dim settings = CType(settingsType.GetProperty("Default", Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing),
                             Configuration.ApplicationSettingsBase)
        settings("SerialPortName") = pattern
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.WaitForExit(5000)
        _process.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class

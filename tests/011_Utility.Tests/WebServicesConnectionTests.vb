Imports SqlServerStandIn

''' <summary>
''' Starts the web services stand-in (out/WebServices/WebServices.dll, stubs/WebServices) on a free port of 127.0.0.1,
''' with its settings file giving the server's MCEGold version 5.3.1.7 and no security.
''' </summary>
Public Class WebServicesFixture
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly _data As String
    Private ReadOnly _process As System.Diagnostics.Process

    Public Sub New()
        Me.New("0")
    End Sub

    ''' <summary>The stand-in with the given security number (1: X509).</summary>
    Protected Sub New(ByVal security As String)
        Dim dll = Path.Combine(StandInProcess.FindRoot(), "out", "WebServices", "WebServices.dll")
        _data = Path.Combine(Path.GetTempPath(), "webservices-tests-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(_data)
        File.WriteAllText(Path.Combine(_data, "WebServices.xml"),
            "<settings><mcegold_version>5.3.1.7</mcegold_version><db_version>1040.0.0</db_version><security>" & security & "</security><payload_size>256</payload_size><authentication_mode>0</authentication_mode></settings>")
        Dim port As Integer
        _process = StandInProcess.Start("web services", dll, "--data """ & _data & """", port)
        Url = "http://127.0.0.1:" & port & "/"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StandInProcess.Stop(_process, _data)
    End Sub
End Class

''' <summary>
''' The server connection page (FormFTDatabase) with the web-services choice: the URL the user types is tested through
''' the shared library's clsISOAP (testConnection), and the server's MCEGold version read (getWebServicesMCEGoldVersion).
''' </summary>
Public Class WebServicesConnectionTests
    Implements IClassFixture(Of WebServicesFixture)

    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(WebServicesConnectionTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    Private ReadOnly _server As WebServicesFixture

    Public Sub New(ByVal server As WebServicesFixture)
        _server = server
    End Sub

    ''' <summary>Tests the URL on the page (its Test button) and reads the server's version; the boxes shown and the version.</summary>
    Private Shared Function TestOnPage(ByVal url As String, ByRef version As String) As List(Of String)
        ' An installation's UI\Req folder: the main program's registry file, beside which the connection file lies.
        Dim root = Path.Combine(Path.GetTempPath(), "utility-ws-" & Guid.NewGuid.ToString("N"))
        Dim folder = Path.Combine(root, "ui", "req")
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(ProgramFolder, "..", "UI", "Req", "mcegold.reg"), Path.Combine(folder, "mcegold.reg"))
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        belmemex.util.General.WriteUnicodeEncodedXmlFile("<connection><connectionstring><alias>MCEGold</alias><databasetype>SQL</databasetype><server>old-server</server><database>old</database><userid>sa</userid><password>x</password><isSQL>1</isSQL><usePort>0</usePort><port>1433</port></connectionstring></connection>", dbc)
        Dim read As String = Nothing
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                      page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormFTDatabase")), Form)
                    CObj(main).dbcFullPath = dbc
                    page.GetType.GetField("MainForm").SetValue(page, main)
                    page.GetType.GetField("MyParent").SetValue(page, main)
                    CObj(page).formInitialize(Nothing, Nothing, dbc, "", CType(4, belmemex.util.AppMode))
                    page.Show()
                    CType(page.Controls.Find("webServicesRB", True)(0), RadioButton).Checked = True
                    page.Controls.Find("serverTB", True)(0).Text = url
                    page.GetType.GetMethod("testServerPic_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                    read = CStr(CObj(page).getWebServicesMCEGoldVersion())
                End Using
            End Sub,
            Function(caption, text) DialogResult.OK)
        Directory.Delete(root, True)
        version = read
        Return shown
    End Function

    <Fact>
    Public Sub AWebServicesUrlOnTheStandInIsLocatedAndGivesItsVersion()
        Dim version As String = Nothing
        Dim shown = TestOnPage(_server.Url, version)
        ' (The page's start may report its registry or connection file first; the test's own boxes follow.)
        Assert.Contains("Connection Status|Web Services has been located", shown)
        Assert.DoesNotContain(shown, Function(s) s.StartsWith("Connection Error|") OrElse s.StartsWith("Web Services Error|"))
        Assert.Equal("5.3.1.7", version)
    End Sub

    <Fact>
    Public Sub AUrlWithNoServerIsReportedAsAConnectionError()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim version As String = Nothing
        Dim shown = TestOnPage("http://127.0.0.1:" & port & "/", version)
        ' The test and the version read each report the failed connection; the page keeps the URL unconfirmed.
        Dim errors = shown.Where(Function(s) s.StartsWith("Connection Error|An error occurred while trying to connect to the network - ")).ToList
        Assert.True(2 = errors.Count, String.Join(" / ", shown))
        Assert.Equal("-1", version)
    End Sub

End Class

Imports System.Net
Imports System.Net.Sockets
Imports RalneTix.BelmeMex.Diagnostic.Connection
Imports General = belmemex.util.General

' Main creates one ConnectionManager and sends every button and menu job to it; these tests call it as Main does.
Public Class ConnectionManagerTests

    Private ReadOnly _manager As New ConnectionManager

    <Fact>
    Public Sub PortTestTellsOpenFromClosedPort()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim openPort = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim message As String = ""
        Try
            Assert.True(_manager.IsPortOpen("127.0.0.1", openPort, message))
            Assert.Contains("is open", message)
        Finally
            listener.Stop()
        End Try
        Assert.False(_manager.IsPortOpen("127.0.0.1", openPort, message))
        Assert.False(_manager.IsPortOpen("127.0.0.1", 70000, message))
        Assert.Contains("out of range", message)
    End Sub

    <Fact>
    Public Sub TestServerLocatesAListeningServerOnly()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Try
            Dim token As New ConnectionToken("127.0.0.1," & port, "mcegold", "sa", "pw", True)
            Assert.Equal(ServerAccessStatus.ServerLocated, _manager.TestServer(token))
        Finally
            listener.Stop()
        End Try
        Assert.Equal(ServerAccessStatus.NetworkAddressNotFound, _manager.TestServer(New ConnectionToken("127.0.0.1," & port, "mcegold", "sa", "pw", True)))
    End Sub

    <Fact>
    Public Sub ImportReadsTheConnectionFromTheSuitesDbcFile()
        ' The connection file as the suite ships and writes it (UI\Req\mcegold.dbc, the Unicode layout).
        Dim path = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(ConnectionManagerTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI", "Req", "mcegold.dbc"))

        Dim token = _manager.ImportDssFile(path)

        Assert.Equal("127.0.0.1,14330", token.Server)
        Assert.Equal("mcegold_ft", token.Database)
        Assert.Equal("sa", token.Login)
        Assert.True(token.IsSqlAuth)
        Assert.Null(_manager.ImportDssFile(path & ".missing"))
    End Sub

    <Fact>
    Public Sub DiagnosticIsSavedEncodedAndReadsBackWithAllItsTables()
        ' Nothing listens on this port: the database tables say that the server could not be reached.
        Dim token As New ConnectionToken("127.0.0.1,1", "mcegold", "sa", "pw", True)
        Dim ds = _manager.GetDiagnosticResults(token)

        Dim names = ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName).ToList()
        Assert.Equal({"ClientSystemInfo", "ConnectionInfo", "Ping", "Table1", "Ports", "BelmemexDbServerInfo"}, names)
        Assert.Equal("********", ds.Tables("ConnectionInfo").Rows(0)("password"))
        ' The outside hosts can't be reached from here: the ping rows say so instead of ending the run.
        Assert.Equal(2, ds.Tables("Ping").Rows.Count)
        Assert.NotEqual("Success", ds.Tables("Ping").Rows(0)("ipstatus"))
        Assert.Equal("CouldNotConnect", ds.Tables("Table1").Columns(0).ColumnName)

        Dim path = IO.Path.GetTempFileName()
        Assert.True(_manager.SaveEncodedFile(path, ds))
        Assert.False(File.ReadAllText(path).Contains("ClientSystemInfo"))
        Dim ms As New MemoryStream
        Assert.True(General.getEncodedXMLFile(path, ms))
        Dim back As New DataSet
        back.ReadXml(ms)
        Assert.Equal(ds.Tables("Ports").Rows.Count, back.Tables("Ports").Rows.Count)
        Assert.Equal(ds.Tables("ClientSystemInfo").Rows(0)(0).ToString, back.Tables("ClientSystemInfo").Rows(0)(0).ToString)
    End Sub

End Class

' Test Connection against the SQL Server stand-in, as a user types its host and port into the form.
Public Class TestConnectionTests
    Implements IClassFixture(Of SqlServerStandIn.StandInFixture)

    Private ReadOnly _server As SqlServerStandIn.StandInFixture
    Private ReadOnly _manager As New ConnectionManager

    Public Sub New(ByVal server As SqlServerStandIn.StandInFixture)
        _server = server
    End Sub

    Private Function Token(ByVal database As String, ByVal password As String) As ConnectionToken
        Return New ConnectionToken("127.0.0.1," & _server.Port, database, "sa", password, True)
    End Function

    <Fact>
    Public Sub TestConnectionTellsGoodLoginFromWrongPasswordAndMissingDatabase()
        Assert.Equal(ServerAccessStatus.ServerLocated, _manager.TestServer(Token("master", SqlServerStandIn.StandInFixture.Password)))
        Assert.Equal(DatabaseAccessStatus.LoginSuccessful, _manager.TestDatabase(Token("master", SqlServerStandIn.StandInFixture.Password)))
        Assert.Equal(DatabaseAccessStatus.LoginFailed, _manager.TestDatabase(Token("master", "wrong")))
        Assert.Equal(DatabaseAccessStatus.InvalidDatabase, _manager.TestDatabase(Token("no_such_db", SqlServerStandIn.StandInFixture.Password)))
    End Sub

    ''' <summary>
    ''' File > Import of a connection file that keeps the server's port apart (usePort 1 and port, as the Utility writes it):
    ''' the window's fields, Test Connection and Run Diagnostic's port rows reach the server at its host and port.
    ''' </summary>
    <Fact>
    Public Sub AnImportedConnectionReachesTheServerAtItsPort()
        Dim dbc = IO.Path.GetTempFileName()
        General.WriteUnicodeEncodedXmlFile("<NewDataSet><connectionstring><isSQL>1</isSQL><userid>sa</userid><password>" & SqlServerStandIn.StandInFixture.Password &
                                           "</password><server>127.0.0.1</server><database>master</database><usePort>1</usePort><port>" & _server.Port & "</port></connectionstring></NewDataSet>", dbc)
        Dim window As New RalneTix.Main
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim field = Function(name As String) CType(GetType(RalneTix.Main).GetField("_" & name, flags).GetValue(window), Windows.Forms.TextBox).Text
        GetType(RalneTix.Main).GetMethod("PopulateFieldsWithConnectionToken", flags).Invoke(window, New Object() {_manager.ImportDssFile(dbc)})
        Dim token = CType(GetType(RalneTix.Main).GetMethod("CreateConnectionToken", flags).Invoke(window, Nothing), ConnectionToken)

        Assert.Equal("127.0.0.1|" & _server.Port, field("portHostTB") & "|" & field("portTB"))
        Assert.Equal(ServerAccessStatus.ServerLocated, _manager.TestServer(token))
        Assert.Equal(DatabaseAccessStatus.LoginSuccessful, _manager.TestDatabase(token))
        Dim sqlPort = _manager.GetDiagnosticResults(token).Tables("Ports").Rows(0)
        Assert.Equal("127.0.0.1|" & _server.Port & "|True", sqlPort("host") & "|" & sqlPort("port") & "|" & sqlPort("is_open"))
    End Sub

End Class

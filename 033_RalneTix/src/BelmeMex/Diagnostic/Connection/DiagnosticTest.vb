' Runs the full connection diagnostic and gathers each step's output as a table in one DataSet,
' while reporting progress to an IDiagnosticDisplay. The steps run in a fixed order: client
' information, connection details, ping, database properties for the given token, port test, and
' then database properties for a second token fixed in code. The display must be supplied at
' construction. The tester objects it uses are created once per instance and reused on every run.
Namespace BelmeMex.Diagnostic.Connection
Public Class DiagnosticTest

    Private _display As IDiagnosticDisplay
    Private _dbTester As DatabaseConnectionTester
    Private _pingTester As PingTester
    Private _portTester As PortTester
    Private _systemInfo As ClientSystemInfo
    Private _permissionsTester As PermissionsTester

    Public Sub New(ByVal display As IDiagnosticDisplay)
        If Not display Is Nothing Then
            _display = display
        Else
            Throw New ArgumentNullException("IDiagnosticDisplay is null - cannot run diagnostic")
        End If
        _dbTester = New DatabaseConnectionTester
        _pingTester = New PingTester
        _portTester = New PortTester
        _systemInfo = New ClientSystemInfo
        _permissionsTester = New PermissionsTester
    End Sub

    Public Function RunDiagnostic(ByVal sConnectToken As ConnectionToken) As DataSet
        ' The DataSet name embeds the current local time as day, month abbreviation, year, then
        ' hours, minutes and seconds separated by dots.
        Dim dsetName As String = "DiagnosticTest_" & System.DateTime.Now.ToString("dd-MMM-yyyyTHH.mm.ss")
        Dim dSet As New DataSet(dsetName)
        _display.Start("Initializing...")
        _display.SetProgressDisplayMinMax(0, 100, 7)

        _display.IncrementProgressDisplay("Gathering Computer Information...")
        dSet.Tables.Add(_systemInfo.GatherInfo)

        _display.IncrementProgressDisplay("Starting Diagnostic...")
        dSet.Tables.Add(sConnectToken.GenerateDataTableWithInfo)

        _display.IncrementProgressDisplay("Running Ping Diagnostic...")
        dSet.Tables.Add(_pingTester.RunDiagnostic())

        _display.IncrementProgressDisplay("Gathering database information...")
        dSet.Tables.Add(_dbTester.GatherDatabaseInformation(sConnectToken))

        _display.IncrementProgressDisplay("Running Port Diagnostic...")
        Dim host As String = Nothing, port As Integer
        ' Splits the token's Server value into the host and port handed to the port test.
        ConnectionManager.SplitServer(sConnectToken.Server, host, port)
        dSet.Tables.Add(_portTester.RunDiagnostic(host, port))

        _display.IncrementProgressDisplay("Testing Connection to BelmeMex Data Center...")
        Dim belmemexSocket As New ConnectionToken("sql.datacenter.example", "DATABASE_NAME", "DATABASE_LOGIN", "DATABASE_PASSWORD", True)
        Dim belmemexStatus As DataTable = CType(_dbTester.GatherDatabaseInformation(belmemexSocket), DataTable)
        ' Both database-information calls name a successful result "DbServerInfo". Renaming this
        ' one prevents a duplicate table name, which the DataSet would reject.
        belmemexStatus.TableName = "BelmemexDbServerInfo"
        dSet.Tables.Add(belmemexStatus)

        _display.Complete("Diagnostic completed")
        Return dSet
    End Function
End Class
End Namespace

Imports SqlServerStandIn

''' <summary>
''' The attached databases as SQLSMO_Interface reads them from the server's catalog (sys.databases joined
''' with sys.master_files), as the Field Tester Local log-in and the backup before a delta update do.
''' </summary>
Public Class SQLSMOTests
    Implements IClassFixture(Of StandInFixture)

    Private ReadOnly _server As StandInFixture

    Public Sub New(ByVal server As StandInFixture)
        _server = server
    End Sub

    <Fact>
    Public Sub AnAttachedDatabaseIsFoundWithItsDataFile()
        Dim name = "smo" & Guid.NewGuid.ToString("N").Substring(0, 8)
        _server.CreateDatabaseWithSchema(name)
        Dim smo As New SQLSMO_Interface
        Dim error_text As String = ""
        Assert.True(smo.initialize(New ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", name,
                                                       False, CStr(_server.Port), "", ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15), True, error_text), error_text)
        Try
            Assert.True(smo.IsDBAttached(name))
            Dim data_file As String = smo.databasePath(name)
            Assert.True(File.Exists(data_file), data_file)
            Assert.False(smo.IsDBAttached("not_attached"))
            Assert.Equal("", smo.databasePath("not_attached"))
        Finally
            smo.closeConnection()
        End Try
    End Sub
End Class

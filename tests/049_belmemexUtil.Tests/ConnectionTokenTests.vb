''' <summary>
''' Checks the connection string each ConnectionToken kind yields and the numbers its connection
''' types take.
''' </summary>
Public Class ConnectionTokenTests

    ''' <summary>
    ''' Only the kind and the dynamic-port flag vary; host, database, port 1500 and timeout 15 stay
    ''' fixed.
    ''' </summary>
    Private Shared Function Token(ByVal mode As ConnectionToken.connectionType, ByVal dynamic_port As Boolean) As ConnectionToken
        Return New ConnectionToken(mode, "agent", "secret", "dbhost", "mcegold", dynamic_port, "1500", "Main",
                                   ConnectionToken.security_mode.noSSL, Nothing, Nothing, 1, 15)
    End Function

    <Fact>
    Public Sub EachModeGivesItsConnectionString()
        ' With a dynamic port the port is left out of the data source; with a fixed one it follows
        ' a comma ("dbhost,1500"), and NT authentication replaces uid and password with Integrated
        ' Security.
        Assert.Equal("data source=dbhost;initial catalog=mcegold;uid=agent;password=secret;Trusted_Connection=False;Connect Timeout=15",
                     Token(ConnectionToken.connectionType.SQL_Authentication, True).GetSqlAuthenticationConnectionString())
        Assert.Equal("data source=dbhost,1500;initial catalog=mcegold;Integrated Security=TRUE;Connect Timeout=15",
                     Token(ConnectionToken.connectionType.NT_Authentication, False).GetSqlAuthenticationConnectionString())

        Dim web = Token(ConnectionToken.connectionType.WebService, True)
        Assert.True(web.isWebServices)
        web.SetOAuthToken = "oauth-token"
        ' A web-service token returns its OAuth token in place of a connection string, and a logon
        ' token, once set, takes its place.
        Assert.Equal("oauth-token", web.GetSqlAuthenticationConnectionString())
        web.logOnToken = "session-token"
        Assert.Equal("session-token", web.GetSqlAuthenticationConnectionString())
    End Sub

    <Fact>
    Public Sub ConnectionFileNumbersMapToModes()
        ' The isSQL column of mcegold.dbc holds these numbers.
        Assert.Equal(ConnectionToken.connectionType.NT_Authentication, CType(0, ConnectionToken.connectionType))
        ' isSQL and isWeb share the numbers 1 and 2 with other names.
        Assert.Equal(ConnectionToken.connectionType.isSQL, CType(1, ConnectionToken.connectionType))
        Assert.Equal(ConnectionToken.connectionType.isWeb, CType(2, ConnectionToken.connectionType))
    End Sub

End Class

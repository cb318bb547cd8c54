' Builds a token whose login and password contain semicolons, an equals sign and a quote, then
' parses GenerateConnectionString's output with SqlConnectionStringBuilder to check every value
' comes back whole.
Imports System.Data.SqlClient
Imports RalneTix.BelmeMex.Diagnostic.Connection

' The connection string that every connection and permission test opens with.
Public Class ConnectionTokenTests

    <Fact>
    Public Sub LoginAndPasswordWithSemicolonsReachTheConnectionWhole()
        Dim token As New ConnectionToken("127.0.0.1,1433", "mcegold", "field;user", "pa;ss=word""1", True)

        Dim built As New SqlConnectionStringBuilder(token.GenerateConnectionString())

        ' Joining both values with a pipe checks them in one assertion.
        Assert.Equal("field;user|pa;ss=word""1", built.UserID & "|" & built.Password)
        Assert.Equal("127.0.0.1,1433|mcegold", built.DataSource & "|" & built.InitialCatalog)
    End Sub

End Class

' Holds the server, database, credentials and authentication mode for one SQL Server connection. A
' token is built either from the first row of a "connectionstring" table in a DataSet or from
' explicit values, and every value is trimmed. Callers check it with IsValid, turn it into a
' SqlClient connection string, or produce a one-row report table. That table masks the password
' with the same "********" text that IsValid treats as a placeholder.
Namespace BelmeMex.Diagnostic.Connection
Public Class ConnectionToken
    Public IsSqlAuth As Boolean
    Public Server As String
    Public Database As String
    Public Login As String
    Public Password As String

    ''' <summary>
    ''' A Nothing DataSet leaves every field Nothing. IsValid then returns False because Server is
    ''' empty.
    ''' </summary>
    Public Sub New(ByVal dssDataset As DataSet)
        If Not dssDataset Is Nothing Then
            ' Only the first row of the "connectionstring" table is read. That table must exist
            ' and hold at least one row.
            Dim dRow As DataRow = dssDataset.Tables("connectionstring").Select()(0)
            Dim srv As String = CType(dRow("server"), String)
            ' usePort 1: the server is reached on the file's port (server,port), as the suite's login reads it.
            If dRow.Table.Columns.Contains("usePort") AndAlso dRow.Table.Columns.Contains("port") AndAlso dRow("usePort").ToString = "1" Then
                If dRow("port").ToString.Trim <> "" Then srv = srv.Trim & "," & dRow("port").ToString.Trim
            End If
            Dim db As String = CType(dRow("database"), String)
            Dim usr As String = CType(dRow("userid"), String)
            Dim pwd As String = CType(dRow("password"), String)
            Dim isSQL As Boolean = CType(dRow("isSQL"), Boolean)
            Me.IsSqlAuth = isSQL
            Me.Server = srv.Trim
            Me.Database = db.Trim
            Me.Login = usr.Trim
            Me.Password = pwd.Trim
        End If
    End Sub

    Public Function IsValid() As Boolean
        If Me.Server Is Nothing OrElse Me.Server.Length = 0 Then Return False
        If Me.Database Is Nothing OrElse Me.Database.Length = 0 Then Return False
        If Me.IsSqlAuth Then
            If Me.Login Is Nothing OrElse Me.Login.Length = 0 Then Return False
        Else
            ' With integrated security, the token is rejected only when both Login and Password
            ' equal the mask written by GenerateDataTableWithInfo.
            If Me.Login = "********" And Me.Password = "********" Then Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Every string argument must be non-null, because each one is trimmed.
    ''' </summary>
    Public Sub New(ByVal server As String, ByVal database As String, ByVal login As String, ByVal password As String, ByVal isSqlAuth As Boolean)
        Me.IsSqlAuth = isSqlAuth
        Me.Server = server.Trim
        Me.Database = database.Trim
        Me.Login = login.Trim
        Me.Password = password.Trim
    End Sub

    Public Function GenerateConnectionString() As String
        Dim connStr As String = ""
        If Me.IsSqlAuth Then
            ' Only the login and password are quoted. The server and database are inserted as they
            ' stand.
            connStr = "data source=" & Me.Server & ";initial catalog=" & Me.Database & ";uid=" & QuoteValue(Me.Login) & ";password=" & QuoteValue(Me.Password) & ";Trusted_Connection=False"
        Else
            ' Login and Password are ignored here, because the connection uses the current Windows
            ' identity.
            connStr = "data source=" & Me.Server & ";initial catalog=" & Me.Database & ";Integrated Security=TRUE"
        End If

        Return connStr
    End Function

    ''' <summary>
    ''' Wraps the value in double quotes and doubles any embedded quotes, so a value can contain ;
    ''' or =. For example, ab"c becomes "ab""c". Nothing becomes "".
    ''' </summary>
    Private Shared Function QuoteValue(ByVal value As String) As String
        If value Is Nothing Then value = ""
        Return """" & value.Replace("""", """""") & """"
    End Function

    Public Function GenerateDataTableWithInfo() As DataTable
        Dim dTable As New DataTable("ConnectionInfo")
        dTable.Columns.Add(New DataColumn("IsSqlAuthentication"))
        dTable.Columns.Add(New DataColumn("Server"))
        dTable.Columns.Add(New DataColumn("Database"))
        dTable.Columns.Add(New DataColumn("Login"))
        dTable.Columns.Add(New DataColumn("Password"))
        Dim dRow As DataRow = dTable.NewRow
        dRow("IsSqlAuthentication") = Me.IsSqlAuth
        dRow("Server") = Me.Server
        dRow("Database") = Me.Database
        dRow("Login") = Me.Login
        ' An empty or Nothing password is shown as it is. Any other password is replaced by the
        ' mask.
        dRow("Password") = If(String.IsNullOrEmpty(Me.Password), Me.Password, "********")
        dTable.Rows.Add(dRow)
        Return dTable
    End Function

End Class
End Namespace

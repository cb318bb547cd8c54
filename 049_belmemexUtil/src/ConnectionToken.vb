Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates

Namespace belmemex.util

    ''' <summary>
    ''' One database connection as the connection file (mcegold.dbc, table connectionstring)
    ''' describes it: Windows or SQL login to a server and database, or a web-services address.
    ''' The isSQL column of that file holds the connectionType number.
    ''' </summary>
    Public Class ConnectionToken

        Public Enum connectionType
            NT_Authentication = 0
            winauth = 0
            direct_from_current_windows_user_without_token = 0

            SQL_Authentication = 1
            SQL = 1
            isSQL = 1
            sqlauth = 1
            sqlConnect = 1
            sqlServer = 1
            CONNECT_SSQL = 1

            WebService = 2
            WebServices = 2
            isWeb = 2
            CONNECT_WEB = 2

            ' the isSQL codes of the EAC's settings file (config.dbc): MSSQLS "0", PG "1", JSON "2"
            MSSQLS = 0
            PG = 1
            JSON = 2
        End Enum

        ''' <summary>The security column of the connection file: 0 none, 1 X509 signing with AES payloads.</summary>
        Public Enum security_mode
            noSSL = 0
            None = 0
            Unspecified = 0
            Unknown = 0
            unencrypted = 0
            enumSECURITY_OFF = 0

            Require_Encryption = 1
            X509 = 1
            security_enabled = 1
        End Enum

        Private _connectMode As connectionType = connectionType.SQL_Authentication
        Private _login As String = ""
        Private _password As String = ""
        Private _server As String = ""
        Private _database As String = ""
        Private _useDynamicPort As Boolean = True
        Private _port As String = ""
        Private _alias As String = ""
        Private _securityType As security_mode = security_mode.noSSL
        Private _serverCertificate As X509Certificate2
        Private _clientCertificate As X509Certificate2
        Private _aesKeySize As Integer = 1
        Private _timeout As Integer = 15
        Private _logOnToken As String = ""
        Private _oAuthToken As String = ""
        Private _loginAuthenticationMode As Integer = 0

        Public Sub New()
        End Sub

        ''' <param name="use_dynamic_port">False: connect to server on port (server,port).</param>
        ''' <param name="server_certificate">The server's public certificate (web services with X509).</param>
        ''' <param name="client_certificate">This client's certificate with its private key.</param>
        ''' <param name="timeout">Seconds to wait for the connection.</param>
        Public Sub New(ByVal connect_mode As connectionType, ByVal login As String, ByVal password As String,
                       ByVal server As String, ByVal database As String, ByVal use_dynamic_port As Boolean,
                       ByVal port As String, ByVal connection_alias As String, ByVal security As security_mode,
                       ByVal server_certificate As X509Certificate2, ByVal client_certificate As X509Certificate2,
                       ByVal aes_key_size As Integer, ByVal timeout As Integer)
            _connectMode = connect_mode
            _login = NotNull(login)
            _password = NotNull(password)
            _server = NotNull(server).Trim
            _database = NotNull(database).Trim
            _useDynamicPort = use_dynamic_port
            _port = NotNull(port).Trim
            _alias = NotNull(connection_alias)
            _securityType = security
            _serverCertificate = server_certificate
            _clientCertificate = client_certificate
            _aesKeySize = aes_key_size
            _timeout = timeout
        End Sub

        ''' <summary>A row of the EAC's settings file (config.dbc): every column as its text; usePort "1" is the dynamic port.</summary>
        Public Sub New(ByVal is_sql As String, ByVal userid As String, ByVal password As String, ByVal server As String,
                       ByVal database As String, ByVal use_port As String, ByVal port As String, ByVal connection_alias As String)
            Me.New(CType(CInt(is_sql), connectionType), userid, password, server, database, use_port = "1", port,
                   connection_alias, security_mode.noSSL, Nothing, Nothing, 1, 15)
        End Sub

        Private Shared Function NotNull(ByVal value As Object) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return ""
            Return value.ToString
        End Function

        Public Property connectMode() As connectionType
            Get
                Return _connectMode
            End Get
            Set(ByVal value As connectionType)
                _connectMode = value
            End Set
        End Property

        Public ReadOnly Property isWebServices() As Boolean
            Get
                Return _connectMode = connectionType.WebService
            End Get
        End Property

        Public Property Server() As String
            Get
                Return _server
            End Get
            Set(ByVal value As String)
                _server = NotNull(value)
            End Set
        End Property

        Public Property Database() As String
            Get
                Return _database
            End Get
            Set(ByVal value As String)
                _database = NotNull(value)
            End Set
        End Property

        Public Property Login() As String
            Get
                Return _login
            End Get
            Set(ByVal value As String)
                _login = NotNull(value)
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = NotNull(value)
            End Set
        End Property

        ''' <summary>In web-services mode the server field holds the service address.</summary>
        Public Property URL() As String
            Get
                Return _server
            End Get
            Set(ByVal value As String)
                _server = NotNull(value)
            End Set
        End Property

        Public Property useDynamicPort() As Boolean
            Get
                Return _useDynamicPort
            End Get
            Set(ByVal value As Boolean)
                _useDynamicPort = value
            End Set
        End Property

        Public Property portNumber() As String
            Get
                Return _port
            End Get
            Set(ByVal value As String)
                _port = NotNull(value)
            End Set
        End Property

        Public Property ConnectionAlias() As String
            Get
                Return _alias
            End Get
            Set(ByVal value As String)
                _alias = NotNull(value)
            End Set
        End Property

        Public Property securityType() As security_mode
            Get
                Return _securityType
            End Get
            Set(ByVal value As security_mode)
                _securityType = value
            End Set
        End Property

        Public Property serverX509Certificate() As X509Certificate2
            Get
                Return _serverCertificate
            End Get
            Set(ByVal value As X509Certificate2)
                _serverCertificate = value
            End Set
        End Property

        Public Property clientX509Certificate() As X509Certificate2
            Get
                Return _clientCertificate
            End Get
            Set(ByVal value As X509Certificate2)
                _clientCertificate = value
            End Set
        End Property

        Public Property AESKeySize() As Integer
            Get
                Return _aesKeySize
            End Get
            Set(ByVal value As Integer)
                _aesKeySize = value
            End Set
        End Property

        Public Property Timeout() As Integer
            Get
                Return _timeout
            End Get
            Set(ByVal value As Integer)
                _timeout = value
            End Set
        End Property

        ''' <summary>The authentication mode of the connection file row (0 password, others Windows / OAuth / PIN).</summary>
        Public Property loginAuthenticationMode() As Integer
            Get
                Return _loginAuthenticationMode
            End Get
            Set(ByVal value As Integer)
                _loginAuthenticationMode = value
            End Set
        End Property

        ''' <summary>The session token the web service hands back with each answer.</summary>
        Public Property logOnToken() As String
            Get
                Return _logOnToken
            End Get
            Set(ByVal value As String)
                _logOnToken = NotNull(value)
            End Set
        End Property

        Public WriteOnly Property SetOAuthToken() As String
            Set(ByVal value As String)
                _oAuthToken = NotNull(value)
            End Set
        End Property

        Public ReadOnly Property OAuthToken() As String
            Get
                Return _oAuthToken
            End Get
        End Property

        ''' <summary>
        ''' The data source part: the server, with ",port" when a fixed port is used.
        ''' </summary>
        Private Function DataSource() As String
            If Not _useDynamicPort AndAlso _port <> "" Then
                Return _server & "," & _port
            End If
            Return _server
        End Function

        ''' <summary>
        ''' The connection string of this token. SQL login: server, database, user and password;
        ''' Windows login: integrated security. In web-services mode it is the session token the
        ''' service issued (the OAuth token before the first one), which every request carries.
        ''' </summary>
        Public Function GetSqlAuthenticationConnectionString() As String
            Select Case _connectMode
                Case connectionType.WebService
                    If _logOnToken <> "" Then Return _logOnToken
                    Return _oAuthToken
                Case connectionType.NT_Authentication
                    Return "data source=" & DataSource() & ";initial catalog=" & _database & ";Integrated Security=TRUE;Connect Timeout=" & _timeout
                Case Else
                    Return "data source=" & DataSource() & ";initial catalog=" & _database & ";uid=" & _login & ";password=" & _password & ";Trusted_Connection=False;Connect Timeout=" & _timeout
            End Select
        End Function

        ''' <summary>
        ''' True when the database (or, in web-services mode, the service address) answers.
        ''' </summary>
        Public Function CanConnectToServer(ByVal pdo As Object) As Boolean
            Try
                If isWebServices Then
                    If _server = "" Then Return False
                    Dim request = System.Net.WebRequest.Create(_server)
                    request.Timeout = _timeout * 1000
                    Using response = request.GetResponse()
                        Return True
                    End Using
                Else
                    If _server = "" OrElse _database = "" Then Return False
                    Using connection As New SqlConnection(GetSqlAuthenticationConnectionString())
                        connection.Open()
                        Return connection.State = ConnectionState.Open
                    End Using
                End If
            Catch ex As Exception
                Debug.WriteLine("CanConnectToServer: " & ex.Message)
                Return False
            End Try
        End Function

        Public Function Clone() As ConnectionToken
            Return DirectCast(Me.MemberwiseClone(), ConnectionToken)
        End Function

        ''' <summary>A row of the Web API's settings file (009, webServicesDBCSettings): no alias, no security, 15 s.</summary>
        Public Sub New(ByVal connect_mode As connectionType, ByVal login As String, ByVal password As String,
                       ByVal server As String, ByVal database As String, ByVal use_dynamic_port As Boolean, ByVal port As String)
            Me.New(connect_mode, login, password, server, database, use_dynamic_port, port, "", security_mode.noSSL, Nothing, Nothing, 1, 15)
        End Sub

        ''' <summary>The connection string (GetSqlAuthenticationConnectionString), as the Web API's SQL calls (009) open it.</summary>
        Public Overrides Function ToString() As String
            Return GetSqlAuthenticationConnectionString()
        End Function

    End Class

End Namespace

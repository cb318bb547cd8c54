Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation

Namespace BelmeMex.Diagnostic.Connection

    ''' <summary>
    ''' The one object the Main form calls for every test: it hands each request on to the tester
    ''' that does the work, and reads and writes the encoded files through General.
    ''' </summary>
    Public Class ConnectionManager

        Private Const DefaultSqlPort As Integer = 1433

        Private _dbTester As New DatabaseConnectionTester
        Private _pingTester As New PingTester
        Private _portTester As New PortTester
        Private _systemInfo As New ClientSystemInfo
        Private _permissionsTester As New PermissionsTester

        Public Function Ping(ByVal host As String) As IPStatus
            Return _pingTester.Ping(host)
        End Function

        Public Function IsPortOpen(ByVal host As String, ByVal port As Integer, ByRef message As String) As Boolean
            Return _portTester.IsPortOpen(host, port, message)
        End Function

        ''' <summary>
        ''' Locates the server of the token: its host name must resolve and its SQL port (the one
        ''' after a comma in "host,port", else 1433) must accept a connection. A named instance
        ''' ("host\instance") is located by its host.
        ''' </summary>
        Public Function TestServer(ByVal sConnectToken As ConnectionToken) As ServerAccessStatus
            Try
                Dim host As String = Nothing, port As Integer
                SplitServer(sConnectToken.Server, host, port)

                Try
                    Dns.GetHostAddresses(host)
                Catch sockEx As Sockets.SocketException
                    Return ServerAccessStatus.NetworkAddressNotFound
                End Try

                Dim message As String = ""
                If _portTester.IsPortOpen(host, port, message) Then
                    Return ServerAccessStatus.ServerLocated
                End If
                Return ServerAccessStatus.NetworkAddressNotFound
            Catch ex As Exception
                Return ServerAccessStatus.UnresolvedError
            End Try
        End Function

        ''' <summary>The host and SQL port of a server name: the port after a comma in "host,port", else 1433; a named
        ''' instance ("host\instance") and "tcp:host" give their host.</summary>
        Public Shared Sub SplitServer(ByVal server As String, ByRef host As String, ByRef port As Integer)
            host = server.Trim
            port = DefaultSqlPort
            If host.Contains(",") Then
                port = CInt(host.Substring(host.IndexOf(",") + 1).Trim)
                host = host.Substring(0, host.IndexOf(",")).Trim
            End If
            If host.Contains("\") Then
                host = host.Substring(0, host.IndexOf("\"))
            End If
            If host.StartsWith("tcp:", StringComparison.OrdinalIgnoreCase) Then
                host = host.Substring(4)
            End If
        End Sub

        Public Function TestDatabase(ByVal sConnectToken As ConnectionToken) As DatabaseAccessStatus
            Return _dbTester.ValidateConnection(sConnectToken)
        End Function

        Public Function TestServerPermissions(ByVal sConnectToken As ConnectionToken, ByRef message As String) As Boolean
            Return _permissionsTester.testConnectionRights(sConnectToken, message)
        End Function

        Public Function IsConnectedToNetwork() As Boolean
            Return _systemInfo.IsConnectedToNetwork()
        End Function

        ''' <summary>
        ''' Runs the whole diagnostic, showing its progress in a small window while it runs.
        ''' </summary>
        Public Function GetDiagnosticResults(ByVal sConnectToken As ConnectionToken) As DataSet
            Using display As New DiagnosticProgressDisplay
                Return New DiagnosticTest(display).RunDiagnostic(sConnectToken)
            End Using
        End Function

        Public Function SaveEncodedFile(ByVal path As String, ByVal ds As DataSet) As Boolean
            Dim xml As String = ds.GetXml
            Return General.WriteEncodedXMLFile(xml, path)
        End Function

        ''' <summary>
        ''' Reads an encoded connection file (mcegold.dbc, in the Unicode layout the suite writes it in, or the older ASCII
        ''' one) into a token; Nothing when the file can't be read or holds no connection.
        ''' </summary>
        Public Function ImportDssFile(ByVal path As String) As ConnectionToken
            Try
                Dim ds As DataSet = General.getEncodedXMLFileWithUnknownEncoding(path)
                If ds Is Nothing Then
                    Return Nothing
                End If
                Return New ConnectionToken(ds)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Namespace

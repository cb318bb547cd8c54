' Probes whether a host accepts TCP connections on given ports. IsPortOpen checks the port range,
' connects and closes at once, and turns socket errors into readable messages. RunDiagnostic calls
' it through RunPingDiagnosticOnSingleHost for a fixed list of ports and gathers one DataTable row
' per port.
Option Explicit On
Option Strict On

Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Namespace BelmeMex.Diagnostic.Connection

    Public Class PortTester

#Region "Private Methods"

        ''' <summary>
        ''' Accepts 0 through 65535 inclusive; for example, 65536 or -1 gives False.
        ''' </summary>
        Private Function IsPortWithinRange(ByVal port As Integer) As Boolean
            If port > 65535 Or port < 0 Then
                Return False
            Else
                Return True
            End If
        End Function

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' A connection that succeeds is closed at once and reported as open. Any failure returns
        ''' False with the exception text in message, so a closed port, an unknown host and a
        ''' timeout differ only in that text.
        ''' </summary>
        Public Function IsPortOpen(ByVal host As String, ByVal port As Integer, ByRef message As String) As Boolean

            Try

                If (IsPortWithinRange(port) = False) Then
                    message = "Port number is out of range (0 to 65535)"
                    Return False
                End If

                ' This constructor resolves host and connects before it returns, so a refused or
                ' unreachable port throws SocketException here.
                Dim tcpClient As New TcpClient(host, port)

                If tcpClient.Connected = True Then
                    tcpClient.Close()
                    message = "Port " & port.ToString & " is open on " & host
                    Return True
                End If

                tcpClient.Connect(host, port)
                tcpClient.Close()
                message = "Port " & port.ToString & " is open on " & host
                Return True

            Catch sockEx As SocketException

                message = sockEx.Message

                Dim errCode As Integer = sockEx.ErrorCode
                ' These two socket error codes get an extra hint; other socket errors keep only
                ' the system message.
                If errCode = 11001 Then
                    message &= " - Host does not exist"
                ElseIf errCode = 10056 Then
                    message &= " - Socket already in use"
                End If

                Return False

            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Ports are probed one after another in this order, each with a blocking connect, so the
        ''' table has seven rows with sqlPort first. A sqlPort equal to one of the fixed ports gives
        ''' a duplicate row.
        ''' </summary>
        Public Function RunDiagnostic(ByVal host As String, Optional ByVal sqlPort As Integer = 1433) As DataTable

            Dim dT As New DataTable("Ports")

            ' Untyped columns hold text, so is_open reads "True" or "False".
            dT.Columns.Add(New DataColumn("host"))
            dT.Columns.Add(New DataColumn("port"))
            dT.Columns.Add(New DataColumn("is_open"))
            dT.Columns.Add(New DataColumn("message"))

            RunPingDiagnosticOnSingleHost(dT, host, sqlPort)
            RunPingDiagnosticOnSingleHost(dT, host, 80)
            RunPingDiagnosticOnSingleHost(dT, host, 8000)
            RunPingDiagnosticOnSingleHost(dT, host, 8001)
            RunPingDiagnosticOnSingleHost(dT, host, 8080)
            RunPingDiagnosticOnSingleHost(dT, host, 443)
            RunPingDiagnosticOnSingleHost(dT, host, 21)

            Return dT

        End Function

        Private Sub RunPingDiagnosticOnSingleHost(ByRef resultsTable As DataTable, ByVal host As String, ByVal portNumber As Integer)

            Dim dR As DataRow
            dR = resultsTable.NewRow

            Dim message As String = ""

            Dim isOpen As Boolean = IsPortOpen(host, portNumber, message)

            dR("host") = host
            dR("port") = portNumber.ToString
            dR("is_open") = isOpen
            dR("message") = message

            resultsTable.Rows.Add(dR)

        End Sub

#End Region

    End Class

End Namespace

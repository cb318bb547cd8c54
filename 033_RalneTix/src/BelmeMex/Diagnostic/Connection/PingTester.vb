Option Explicit On
Option Strict On

Imports System.Net.NetworkInformation

Namespace BelmeMex.Diagnostic.Connection

    Public Class PingTester

        ''' <summary>
        ''' pings the remote network address and returns a ipstatus
        ''' </summary>
        ''' <param name="hostName">The network address that referes to the database server to which to try to connect</param>
        ''' <returns>The ipstatus from the ping attempt</returns>
        Public Function Ping(ByVal hostName As String) As IPStatus
            Try
                Dim oPingReply As PingReply

                Using oPing As New Ping
                    oPingReply = oPing.Send(hostName)
                End Using
                Ping = oPingReply.Status
            Catch ex As Exception
                Ping = IPStatus.Unknown
            End Try
        End Function

        ''' <summary>
        ''' pings the remote network address and throws any errors or returns a pingreply object with round trip time and status information
        ''' </summary>
        ''' <param name="hostName">The network address that referes to the database server to which to try to connect</param>
        ''' <returns>The pingreply object with full information about the round trip</returns>
        Public Function FullPing(ByVal hostName As String) As PingReply

            Dim oPingReply As PingReply

            Using oPing As New Ping
                oPingReply = oPing.Send(hostName)
            End Using

            Return oPingReply
        End Function

        Public Function RunDiagnostic() As DataTable

            Dim dT As New DataTable("Ping")

            dT.Columns.Add(New DataColumn("host"))
            dT.Columns.Add(New DataColumn("ipstatus"))
            dT.Columns.Add(New DataColumn("round_trip_time"))
            dT.Columns.Add(New DataColumn("address"))

            RunPingDiagnosticOnSingleHost(dT, "google.com")

            RunPingDiagnosticOnSingleHost(dT, "yahoo.com")

            Return dT

        End Function

        Private Sub RunPingDiagnosticOnSingleHost(ByRef resultsTable As DataTable, ByVal host As String)

            Dim dR As DataRow
            Dim pRes As PingReply
            dR = resultsTable.NewRow

            dR("host") = host
            Try
                pRes = FullPing(host)
            Catch ex As Exception
                ' A host that can't be resolved or reached is reported as Ping reports it.
                dR("ipstatus") = IPStatus.Unknown.ToString
                resultsTable.Rows.Add(dR)
                Exit Sub
            End Try

            dR("ipstatus") = CType(pRes.Status, System.Net.NetworkInformation.IPStatus).ToString
            dR("round_trip_time") = pRes.RoundtripTime.ToString
            dR("address") = pRes.Address

            resultsTable.Rows.Add(dR)

        End Sub


    End Class

End Namespace

Imports System.Net
Imports System.Net.Sockets
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The message bus the main window starts after the log-in (initializeMCEGoldBus): component "AzureBus" from the
''' registry, with the bus address and topics of mcegold.dbc (table bus: the Service Bus stand-in on this machine).
''' </summary>
Public Class BusStartTests

    ''' <summary>
    ''' After the log-in the bus start gives the component the address, both topics and the agent, and its listener
    ''' makes the agent's subscription on the receiver topic of the stand-in; closing the component removes it.
    ''' </summary>
    <Fact>
    Public Sub AfterLogin_TheBusStartMakesTheAgentsSubscriptionOnTheStandIn_AndClosingRemovesIt()
        Dim form = NewMainForm()
        Using db As New LoginDatabase, standin As New ServiceBusStandIn
            Dim login As LoginDialog = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    login = LoginTests.OpenLoginDialog(form, db)
                    CType(GetField(login, "_tboxPassword"), TextBox).Text = LoginDatabase.AgentPassword
                    login.LogIntoMceGold()
                    Assert.True(login.isLoginOk AndAlso login.loginStatusIsOk)
                    Invoke(form, "initializeMCEGoldBus")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.True(shown.Count = 0, String.Join(" / ", shown))
            Dim bus = form.getComponentRef("AzureBus")
            Assert.Same(bus, form.BUS_OBJECT)
            Dim agent = form.activeSelection.agent.agent_uuid
            Assert.StartsWith("Endpoint=sb://127.0.0.1/", login.getAzureBusAddress())
            Assert.True(bus.CheckIfTopicSubscriptionExists(login.getAzureBusAddress(), login.AzureBusReceiverTopic(), agent))

            CType(bus.CloseComponent(), Threading.Tasks.Task).Wait()
            Assert.False(bus.CheckIfTopicSubscriptionExists(login.getAzureBusAddress(), login.AzureBusReceiverTopic(), agent))
        End Using
        ' The bus start's log folder (the program's folder & "Logs": here beside the test's out folder).
        Try
            Directory.Delete(AppDomain.CurrentDomain.BaseDirectory & "Logs", True)
        Catch ex As IOException
        End Try
    End Sub

End Class

''' <summary>
''' The Service Bus stand-in (out/ServiceBus) on 127.0.0.1 (AMQP 5671, management 443: the ports the real client uses),
''' with its certificate trusted by Mono (cert-sync --user).
''' </summary>
Public NotInheritable Class ServiceBusStandIn
    Implements IDisposable

    Private ReadOnly _process As Process

    Public Sub New()
        Dim folder = Path.Combine(StandInProcess.FindRoot(), "out", "ServiceBus")
        _process = Process.Start(New ProcessStartInfo("dotnet", """" & Path.Combine(folder, "ServiceBus.dll") & """") With {.UseShellExecute = False})
        For i = 0 To 150
            Try
                Using c As New TcpClient()
                    c.Connect(IPAddress.Loopback, 443)
                    Exit For
                End Using
            Catch ex As SocketException When i < 150
                Threading.Thread.Sleep(200)
            End Try
        Next
        ' Mono's BTLS store keeps a certificate under a file named by its subject: where another certificate for
        ' 127.0.0.1 was trusted before (an earlier clone's stand-in), cert-sync writes the new one under that name and
        ' then removes "the old one", the same file; a second run finds none and adds it.
        For run = 1 To 2
            Using sync = Process.Start(New ProcessStartInfo("cert-sync", "--user """ & Path.Combine(folder, "ServiceBus.pem") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                sync.StandardOutput.ReadToEnd()
                sync.WaitForExit()
            End Using
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not _process.HasExited Then _process.Kill()
            _process.WaitForExit(5000)
        Catch ex As InvalidOperationException
        End Try
    End Sub

End Class

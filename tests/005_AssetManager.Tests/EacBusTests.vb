Imports System.Net
Imports System.Net.Sockets
Imports SqlServerStandIn

''' <summary>
''' The EAC screens over the message bus: the bus component ("AzureBus", from the registry) started as the main program
''' starts it after the log-in, against the Service Bus stand-in with an EAC controller on it (stubs/ServiceBus, Eac.cs).
''' </summary>
Public Class EacBusTests

    Private Const ReceiverTopic As String = "eac-to-mcegold"
    Private Const SenderTopic As String = "mcegold-to-eac"
    Private Const BusAddress As String = "Endpoint=sb://127.0.0.1/;SharedAccessKeyName=RootManageSharedAccessKey;SharedAccessKey=c3RhbmQtaW4ta2V5"

    ''' <summary>
    ''' A folder with an EAM of an EAC: the navigator's "PdMAEYE System Status" (live mode) opens the status window and
    ''' asks the folder's EAC for the live state of its EAMs; the window lists the EAMs the EAC answers with. After the
    ''' first list it asks the EAC to publish their live state (publishLiveEAMStatus); the EAC syncs each EAM
    ''' (syncLiveEAMStatus) and the window updates its row: an idle EAM is shown "Not Scheduled", one in a test its state
    ''' and mode.
    ''' </summary>
    <Fact>
    Public Sub SystemStatus_FromTheFoldersMenu_ListsTheEamsAsTheEacSyncsThem()
        Dim rows = ShowSystemStatus({"Motor 7 EAM|EM-1007|0|0", "Fan 2 EAM|EM-2002|3|2"}, Function(r) r.Count >= 2 AndAlso r(0).EndsWith("Not Scheduled"))
        Assert.Equal({"Motor 7 EAM|EM-1007|Idle|Not Scheduled", "Fan 2 EAM|EM-2002|Test In Progress|Surveillance"}, rows)
    End Sub

    ''' <summary>
    ''' The trend plot of a segment with an EAM of an EAC (command showCase1TrendPlot, on the segment chosen in the
    ''' navigator, for the test type of the historian's KPI, Total power: 13): the navigator queues the task in the
    ''' database, tells the EAC and asks for the task's state while it shows its waiting notice; the EAC carries the task
    ''' out (its package row, the queue row marked completed) from the readings it took of the segment's motor and
    ''' answers; the navigator reads the package and opens the trend chart, a series a measurement with its two readings;
    ''' the waiting notice closes by itself soon after the answer (not at its 60 s time-out). Asked for a test type of
    ''' which the EAC has no readings, the user is told there is no data for the plot.
    ''' </summary>
    <Fact>
    Public Sub TrendPlot_OfASegment_IsCarriedOutByTheEacAndShowsItsReadings()
        Dim eac_uuid = Guid.NewGuid.ToString
        Using program As New ProgramBehindTheCheck(), eac As New EacOnTheBus(eac_uuid, {"Motor 7 EAM|EM-1007"}, ProgramBehindTheCheck.GetField(program, "_server").ConnectionString(ProgramBehindTheCheck.DatabaseName) & ";Encrypt=False")
            Dim folder = program.NewFolder("Compressor house")
            program.Exec("update segment set sg_db_site = '0000000000000000', sg_type_code = 0 where segment_UUID = @uuid", "@uuid", folder)
            Dim motor = program.NewAsset("Motor 7", folder)
            ' Two power tests the EAM took (measurement source 3), at 10:00 and 10:05, with four of their readings.
            For i = 0 To 1
                program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, lc_test_status, UUID, rstat_type_code) values (@asset, @at, 13, 1, @site, 2, 3, 1, @uuid, 1)",
                             "@asset", motor, "@at", "2026-12-14 10:0" & 5 * i & ":00", "@site", ProgramBehindTheCheck.SiteCode, "@uuid", Guid.NewGuid.ToString)
            Next
            For Each mloc In {6, 9, 69, 70}
                Dim location = program.Location(motor, mloc)
                For i = 0 To 1
                    program.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code) values (@site, @location, @at, 0, @value, 'BELMEMEX', 1, 1)",
                                 "@site", ProgramBehindTheCheck.SiteCode, "@location", location, "@at", "2026-12-14 10:0" & 5 * i & ":00", "@value", mloc + i + 0.5)
                Next
            Next
            Dim eam_uuid = Guid.NewGuid.ToString
            program.Exec("insert into eam_on_segment (segment_UUID, eam_uuid, segment_site, rstat_type_code) values (@folder, @eam, @site, 1)", "@folder", folder, "@eam", eam_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid) values (@eam, @eac)", "@eam", eam_uuid, "@eac", eac_uuid)
            program.Form.activeSelection.appMode = Global.belmemex.util.AppMode.Live
            Dim bus = StartBus(program)
            Try
                Dim answered As DateTime = DateTime.MaxValue
                Dim closedAfter As TimeSpan
                Dim plotted As List(Of String) = Nothing
                Dim boxes = MessageBoxAnswerer.Run(
                    Sub()
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.ClickFolder(navigator, "Compressor house")
                        ' The user's click in the navigator activates it (no window manager here to do it).
                        ProgramBehindTheCheck.RaiseOn(navigator, "OnActivated", EventArgs.Empty)
                        program.Form.activeSelection.historian.HistorianTestTypeID = 13
                        program.Form.executeMethod("showCase1TrendPlot", "AssetManager", Nothing)
                        closedAfter = DateTime.Now - answered
                        ' The chart's series (the last one is its cursor) and their readings (the minutes between are its holes).
                        Dim series = ProgramBehindTheCheck.Member(ProgramBehindTheCheck.OpenForm("FormTrendPlotChart"), "C1Chart2").ChartGroups.Group0.ChartData.SeriesList
                        plotted = Enumerable.Range(0, series.Count - 1).Select(Function(n) CStr(series(n).Label) & ": " & String.Join(" ", CType(series(n).Y, IEnumerable).Cast(Of Object)().Select(Function(y) CDbl(y)).Where(Function(y) y > 0.01))).ToList()
                        program.Form.activeSelection.historian.HistorianTestTypeID = 11
                        program.Form.executeMethod("showCase1TrendPlot", "AssetManager", Nothing)
                        ' A late answer to the first task's state requests may end the wait early: the second task's
                        ' answer still comes to the open navigator, which takes the task off its list as it shows it.
                        Dim answer_in = DateTime.Now.AddSeconds(60)
                        Do While program.Form.activeSelection.segment.taskList.Count > 0 AndAlso DateTime.Now < answer_in
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Loop
                        navigator.Close()
                        Application.DoEvents()
                    End Sub, Function(caption, text) DialogResult.OK,
                    Sub(window)
                        If window.GetType.Name <> "formAwaitingTask" Then Return
                        Dim until = DateTime.Now.AddSeconds(60)
                        Do While program.Pdl.getEACTaskQueue().Tables(0).Select("completed <> '1'").Length > 0 AndAlso DateTime.Now < until
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Loop
                        ' The EAC's answer reaches the navigator, which takes the task off its list as it shows the result.
                        Do While program.Form.activeSelection.segment.taskList.Count > 0 AndAlso DateTime.Now < until
                            Application.DoEvents()
                            Threading.Thread.Sleep(100)
                        Loop
                        answered = DateTime.Now
                    End Sub, 180000)

                Assert.True(closedAfter < TimeSpan.FromSeconds(10), "the waiting notice closed " & closedAfter.TotalSeconds & " s after the answer")
                Assert.Equal({"CurrentFundRMSavg_43: 6.5 7.5", "VoltLtLFundRMSavg_12: 9.5 10.5", "KW_PhaseTotal_69: 69.5 70.5", "PF_PhaseAverage_72: 70.5 71.5"}, plotted)
                Assert.Equal(1, boxes.Count)
                Assert.StartsWith("Trend Plot|No data was found for trend plot chart.", boxes(0))
            Finally
                CType(bus.CloseComponent(), Threading.Tasks.Task).Wait()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The historian's Get Tests (its chart's menu, at the cursor's date) on a motor in a folder with an EAM of an EAC:
    ''' the open navigator queues the test-history task and waits for it; the EAC carries it out and answers; the
    ''' navigator reads the package and opens the EAC's test history window of the motor; the waiting notice closes.
    ''' </summary>
    <Fact>
    Public Sub HistorianGetTests_IsCarriedOutByTheEacAndOpensItsTestHistory()
        Dim eac_uuid = Guid.NewGuid.ToString
        Using program As New ProgramBehindTheCheck(), eac As New EacOnTheBus(eac_uuid, {"Motor 7 EAM|EM-1007"}, ProgramBehindTheCheck.GetField(program, "_server").ConnectionString(ProgramBehindTheCheck.DatabaseName) & ";Encrypt=False")
            Dim folder = program.NewFolder("Compressor house")
            Dim motor = program.NewAsset("Motor 7", folder)
            ' Its horsepower typed in its nameplate.
            program.Exec("update asset_num_data set data_value = 40 where asset_UUID = @uuid and an_type_code = @code", "@uuid", motor, "@code", program.HorsepowerCode)
            Dim now = DateTime.UtcNow
            For Each reading In {(now.AddDays(-3), 10.0), (now.AddDays(-2), 12.5), (now.AddDays(-1), 14.0)}
                program.Exec("insert into time_series_data (gmt_event, asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, data_value) values (@at, @asset, 69, 1, 13, @value)",
                             "@at", reading.Item1.ToString("yyyy-MM-dd HH:00:00"), "@asset", motor, "@value", reading.Item2)
            Next
            Dim eam_uuid = Guid.NewGuid.ToString
            program.Exec("insert into eam_on_segment (segment_UUID, eam_uuid, segment_site, rstat_type_code) values (@folder, @eam, @site, 1)", "@folder", folder, "@eam", eam_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid) values (@eam, @eac)", "@eam", eam_uuid, "@eac", eac_uuid)
            ' The installed settings file with its series database (tsd_connect_string) at this test's database.
            Dim settings = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(Path.Combine(ProgramBehindTheCheck.ProgramFolder, "Req", "mcegold.dbc"))
            Dim series_db = settings.Tables("tsd_connect_string").Rows(0)
            series_db("server") = "127.0.0.1," & CType(ProgramBehindTheCheck.GetField(program, "_server"), StandInFixture).Port
            series_db("database") = ProgramBehindTheCheck.DatabaseName
            Dim ui_folder = Path.Combine(Path.GetTempPath, "historian-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Path.Combine(ui_folder, "Req"))
            Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(settings.GetXml, Path.Combine(ui_folder, "Req", "mcegold.dbc"))
            program.Form.SetPdoTimeInfo()
            Dim bus = StartBus(program)
            Try
                Dim history As Form = Nothing
                Dim plate As String() = Nothing
                Dim boxes = MessageBoxAnswerer.Run(
                    Sub()
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.ClickFolder(navigator, "Compressor house")
                        ProgramBehindTheCheck.RaiseOn(navigator, "OnActivated", EventArgs.Empty)
                        HistorianTests.ClickListRow(navigator, "Motor 7")
                        program.Form.ConstructUIMenus()
                        Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                        ProgramBehindTheCheck.SetField(program.Form, "_uiAssemblyLocation", ui_folder)
                        assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Historian").PerformClick()
                        Application.DoEvents()
                        program.Form.activeSelection.appMode = Global.belmemex.util.AppMode.Live
                        Dim historian = ProgramBehindTheCheck.OpenForm("FormHistorian")
                        Dim dates = CType(ProgramBehindTheCheck.GetField(historian, "datelist"), System.Collections.ICollection)
                        ProgramBehindTheCheck.SetField(historian, "selectedDateIndexFromCursor", dates.Count - 30)
                        ProgramBehindTheCheck.Invoke(historian, "GetTests_Click", Nothing, EventArgs.Empty)
                        history = ProgramBehindTheCheck.OpenForm("FormEACTestHistory")
                        If history IsNot Nothing Then
                            ' Its nameplate column: the motor's items by name, with value and unit.
                            Dim sheet As Object = CType(CType(ProgramBehindTheCheck.Member(history, "PanelNamePlate"), Control).Controls(0).Controls(0), Object).ActiveSheet
                            plate = Enumerable.Range(0, CInt(sheet.RowCount)).Select(Function(r) CStr(sheet.Cells(r, 0).Text) & "=" & CStr(sheet.Cells(r, 1).Text)).Take(2).ToArray()
                            history.Close()
                        End If
                        historian.Close()
                        navigator.Close()
                        Application.DoEvents()
                    End Sub, Function(caption, text) DialogResult.OK, Sub(window) Return, 90000)

                Assert.True(boxes.Count = 0, String.Join(" / ", boxes))
                Assert.NotNull(history)
                Assert.Contains("Motor 7", history.Text)
                Assert.Equal({"Horsepower=40 HP", "Voltage="}, plate)
            Finally
                ProgramBehindTheCheck.SetField(program.Form, "_uiAssemblyLocation", ProgramBehindTheCheck.ProgramFolder)
                Directory.Delete(ui_folder, True)
                CType(bus.CloseComponent(), Threading.Tasks.Task).Wait()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The navigator's "PdMAEYE System Status" on a folder with an EAM of an EAC (given its EAMs as "name|serial" or
    ''' "name|serial|test state|test mode"), in live mode with the bus started: the status window's rows ("name|serial|
    ''' state|mode") once <paramref name="shown"/> holds for them (or after 30 s).
    ''' </summary>
    Private Shared Function ShowSystemStatus(eams As String(), shown As Func(Of List(Of String), Boolean)) As List(Of String)
        Dim eac_uuid = Guid.NewGuid.ToString
        Using program As New ProgramBehindTheCheck(), eac As New EacOnTheBus(eac_uuid, eams)
            Dim folder = program.NewFolder("Compressor house")
            Dim eam_uuid = Guid.NewGuid.ToString
            program.Exec("insert into eam_on_segment (segment_UUID, eam_uuid, segment_site, rstat_type_code) values (@folder, @eam, @site, 1)", "@folder", folder, "@eam", eam_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            program.Exec("insert into eam_on_eac (eam_UUID, eac_uuid) values (@eam, @eac)", "@eam", eam_uuid, "@eac", eac_uuid)
            program.Form.activeSelection.appMode = Global.belmemex.util.AppMode.Live
            Dim bus = StartBus(program)
            Try
                Dim rows As List(Of String) = Nothing
                Dim boxes = MessageBoxAnswerer.Run(
                    Sub()
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.FolderMenu(navigator, "Compressor house", "PdMAEYE System Status")
                        Dim status = ProgramBehindTheCheck.OpenForm("FormEAC_EAMTestSchedulesStatus")
                        Assert.NotNull(status)
                        Dim grid = CType(ProgramBehindTheCheck.Member(status, "DataGridView1"), DataGridView)
                        Dim until = DateTime.Now.AddSeconds(30)
                        Do
                            rows = grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToList()
                            If shown(rows) OrElse DateTime.Now > until Then Exit Do
                            Application.DoEvents()
                            Threading.Thread.Sleep(50)
                        Loop
                        ' The bus hands each message to every registered window in turn, on the window's thread (Invoke):
                        ' the replies reach the navigator too before the user closes the windows (on their own thread,
                        ' which ends with Run); closing, they leave the bus list.
                        Dim handed = DateTime.Now.AddSeconds(3)
                        While DateTime.Now < handed
                            Application.DoEvents()
                            Threading.Thread.Sleep(20)
                        End While
                        status.Close()
                        navigator.Close()
                        Application.DoEvents()
                    End Sub, Function(caption, text) DialogResult.OK)

                Assert.Empty(boxes)
                Return rows
            Finally
                CType(bus.CloseComponent(), Threading.Tasks.Task).Wait()
            End Try
        End Using
    End Function

    ''' <summary>The bus start of the main program after the log-in (MainForm.initializeMCEGoldBus): the address, both
    ''' topics and the agent, then the listener and the sender.</summary>
    Private Shared Function StartBus(program As ProgramBehindTheCheck) As Object
        Dim bus = program.Form.getComponentRef("AzureBus")
        ' The bus keeps the windows it hands each message to in one list for the process (static), as the program's one
        ' process has. The navigators of earlier tests' programs, left in it on their ended threads, would take each message
        ' after this test's windows and hold it without end (Invoke to a thread that no longer runs): no later message would
        ' come. This program's bus starts with none, as in the program's own process.
        CType(bus.GetType.GetField("_parentObjectList", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Collections.IList).Clear()
        program.Form.BUS_OBJECT = bus
        bus.InitializeBus(BusAddress, ReceiverTopic, SenderTopic, program.AgentUuid.ToString, True)
        bus.InitializeBusListener(120)
        bus.InitializeBusSender()
        Return bus
    End Function

End Class

''' <summary>
''' The Service Bus stand-in (out/ServiceBus) on 127.0.0.1 with one EAC controller on it (its UUID and its EAMs, given
''' as "name|serial" or "name|serial|test state|test mode"; where given, the connection string of the program's
''' database, in which the EAC carries out the queued tasks), its certificate trusted by Mono (cert-sync --user).
''' </summary>
Public NotInheritable Class EacOnTheBus
    Implements IDisposable

    Private ReadOnly _process As Diagnostics.Process

    Public Sub New(eac_uuid As String, eams As String(), Optional database As String = Nothing)
        Dim folder = Path.Combine(StandInProcess.FindRoot(), "out", "ServiceBus")
        Dim args As New Text.StringBuilder("""" & Path.Combine(folder, "ServiceBus.dll") & """ --Eac:Uuid=" & eac_uuid)
        If database IsNot Nothing Then args.Append(" ""--Eac:Database=" & database & """")
        For i = 0 To eams.Length - 1
            Dim parts = eams(i).Split("|"c)
            args.Append(" ""--Eac:Eams:" & i & ":Name=" & parts(0) & """ --Eac:Eams:" & i & ":Serial=" & parts(1))
            If parts.Length > 3 Then args.Append(" --Eac:Eams:" & i & ":TestStatusCode=" & parts(2) & " --Eac:Eams:" & i & ":TestModeId=" & parts(3))
        Next
        _process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("dotnet", args.ToString) With {.UseShellExecute = False})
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
        ' 127.0.0.1 was trusted before, cert-sync writes the new one under that name and then removes "the old one", the
        ' same file; a second run finds none and adds it.
        For run = 1 To 2
            Using sync = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("cert-sync", "--user """ & Path.Combine(folder, "ServiceBus.pem") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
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

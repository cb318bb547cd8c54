''' <summary>
''' The bar-to-bar test as a user runs it on a P-series tester: the command of component "1" opens the classic
''' bar-to-bar test in the main window; with "test and continue" Test reads one bar after another (the resistance
''' between the leads over MCERunNet and the P-series tester stand-in) until Pause; Test again reads the next bar;
''' closing the window saves the test through the data layer over the SQL stand-in.
''' </summary>
Public Class BarToBarTestRunTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    <Fact>
    Public Sub BarToBarTest_FromComponent1_ReadsBarsUntilPaused_ContinuesAndSaves()
        Using program As New MceProgram
            ' A DC motor's armature (section 4), the bar-to-bar test (type 1).
            Dim uuid = program.SelectNewAsset("Motor 9", 4, 1, 4)
            ' The set-up the test selection hands on, from the data layer: the span (set-up item 20) the new asset took, 12 bars.
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim paused As Integer = 0
            Dim readings As New List(Of String)
            Dim viewed As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showbartobartest", Nothing)
                    Dim window As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "BarToBarTest")
                    Assert.True(window.Visible)
                    Dim sheet = CType(Control(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    Dim test = CType(Control(window, "ButtonTest"), Button)
                    Dim pause = CType(Control(window, "ButtonPause"), Button)
                    Dim continued = CType(Control(window, "chkTestAndContinue"), CheckBox)
                    ' Pause pressed once the third bar shows (the run reads on, pumping messages, until then).
                    Using timer As New Timer With {.Interval = 20}
                        AddHandler timer.Tick, Sub()
                                                   If sheet.Cells(3, 1).Text <> "" AndAlso pause.Enabled Then
                                                       timer.Stop()
                                                       pause.PerformClick()
                                                   End If
                                               End Sub
                        continued.Checked = True
                        timer.Start()
                        test.PerformClick()
                    End Using
                    Assert.False(pause.Enabled, "the run did not end on Pause")
                    Do While sheet.Cells(paused + 1, 1).Text <> ""
                        paused += 1
                    Loop
                    ' Test again, one bar at a time: the next bar.
                    continued.Checked = False
                    test.PerformClick()
                    For r As Integer = 1 To paused + 2
                        readings.Add(sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text)
                    Next
                    window.Close()
                    Assert.True(window.IsDisposed, "the window did not close")
                    ' The saved test picked in the asset's test history, its bar-to-bar data window opened.
                    Dim history = program.Part.Form.activeSelection.testhistory
                    history.asset_org_site = MceProgram.SiteCode
                    history.asset_UUID = uuid
                    history.belmemex_as_sect_id = "4"
                    history.test_type_id = 1
                    history.gmt_date_time = Global.belmemex.util.General.convertTestDateTime(program.Scalar("select gmt_event from belmemex_test_event"), 1)
                    program.Part.Component.methodInterface("showbartobardata", Nothing)
                    Dim viewer As Form = MessageBoxAnswerer.OpenWindows().Single(Function(f) f.GetType.Name = "BarToBarData")
                    viewed.Add(CType(Control(viewer, "lblValMotSect"), Label).Text & "|" & CType(Control(viewer, "lblValSpan"), Label).Text)
                    Dim bars = CType(Control(viewer, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 1 To bars.RowCount - 1
                        viewed.Add(bars.Cells(r, 0).Text & "|" & bars.Cells(r, 1).Text)
                    Next
                    viewer.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, DialogResult.OK))
            ' The stand-in's winding (1.25 Ω, leads 1-2: 1.305 Ω) on each bar read; span 12; the bar after the last
            ' read stays empty.
            Assert.InRange(paused, 3, 20)
            Dim expected = Enumerable.Range(1, paused + 1).Select(Function(b) b & " - " & (b + 12) & "|1.305").Concat({(paused + 2) & " - " & (paused + 14) & "|"})
            Assert.Equal(expected.ToArray, readings.ToArray)
            Assert.Equal({"Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(2).ToArray)
            ' The test event, its span and its readings (bars and resistances).
            Assert.Equal(1, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(12.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 4063")))
            Assert.Equal(2, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data where raw_data is not null")))
            ' Reopened from the test history: the section and span tested, the bars read, with their span and resistances.
            Assert.Equal({"Armature|12"}.Concat(readings.Take(paused + 1)).ToArray, viewed.ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' The same on an M-series tester: the command opens the M-series bar-to-bar window; with "test and continue" Test
    ''' reads bar after bar on its background worker (through MCERunNet, MCIRunM and the simulated M-series tester) until
    ''' Pause, each on the chart too; Exit saves the test. It runs on the thread that made the main window, where the
    ''' worker's progress is posted.
    ''' </summary>
    <Fact>
    Public Sub BarToBarTest_OnAnMSeriesTester_ReadsBarsUntilPaused_AndSaves()
        Using program As New MceProgram
            ' What the licence check gives an M-series tester (isMSeries); MCERunNet set up on it, as at the program's start.
            ProgramFixture.SetField(program.Part.Form, "_isMSeries", True)
            program.Part.Form.getComponentRef("MCERunNet").methodinterface("setup", Nothing)
            Dim uuid = program.SelectNewAsset("Motor 11", 4, 1, 4)
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim shown As New List(Of String)
            Using answer As New Timer With {.Interval = 100}
                AddHandler answer.Tick,
                    Sub()
                        For Each box In MessageBoxAnswerer.OpenWindows().Where(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None).ToList
                            Dim text = CStr(box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                            shown.Add(box.Text & "|" & text)
                            box.DialogResult = If(text.StartsWith("Do you want to save"), DialogResult.Yes, DialogResult.OK)
                        Next
                    End Sub
                answer.Start()
                program.Part.Form.Show()
                program.Part.Component.methodInterface("showbartobartest", Nothing)
                Dim window As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "BarToBarTestMSeries")
                Assert.True(window.Visible AndAlso Not window.IsDisposed, "the window did not open")
                Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                CType(ProgramFixture.Member(window, "chkTestAndContinue"), CheckBox).Checked = True
                CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                Dim until As DateTime = DateTime.Now.AddSeconds(60)
                Do While sheet.Cells(3, 1).Text = "" AndAlso DateTime.Now < until
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Loop
                CType(ProgramFixture.Member(window, "ButtonPause"), Button).PerformClick()
                Dim readings As New List(Of String)
                For r As Integer = 1 To 5
                    readings.Add(sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text)
                Next
                Dim plotted = CType(ProgramFixture.Member(window, "Chart"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList(0).Y
                CType(ProgramFixture.Member(window, "ButtonExit"), Button).PerformClick()
                Assert.True(window.IsDisposed, "the window did not close")
                ' The simulated tester's bar-to-bar resistance (1.305 ohm) on each bar read, span 12, and on the chart.
                Dim bars = readings.TakeWhile(Function(r) Not r.EndsWith("|")).Count
                Assert.InRange(bars, 3, 4)
                Assert.Equal(Enumerable.Range(1, 5).Select(Function(b) b & " to " & (b + 12) & "|" & If(b <= bars, "1.305", "")).ToArray, readings.ToArray)
                Assert.Equal(Enumerable.Repeat(1.305, bars).ToArray, Enumerable.Range(0, bars).Select(Function(i) Math.Round(CDbl(plotted(i)), 3)).ToArray)
            End Using
            Assert.Equal({"Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(2).ToArray)
            Assert.Equal(1, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
        End Using
    End Sub

End Class

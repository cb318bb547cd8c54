''' <summary>
''' The simplified bar-to-bar test as the simplified program runs it on an M-series tester: component "1"'s data capture
''' for a bar-to-bar set-up (ShowDataCapture) gives the stackable test form; Test checks leads 1 and 2 and reads one bar
''' after another on its background worker (through MCERunNet, MCIRunM and the simulated M-series tester) until Pause;
''' closing it saves the test through the data layer over the SQL stand-in; the simplified viewer shows the saved bars.
''' It runs on the thread that made the main window, where the worker's progress is posted (Mono's forms post to the first
''' thread that made a window).
''' </summary>
Public Class BarToBarTestFormRunTests

    <Fact>
    Public Sub SimplifiedBarToBarTest_OnAnMSeriesTester_ReadsBarsUntilPaused_AndSaves()
        Using program As New MceProgram
            ' What the licence check gives an M-series tester (isMSeries); MCERunNet set up on it, as at the program's start.
            ProgramFixture.SetField(program.Part.Form, "_isMSeries", True)
            program.Part.Form.getComponentRef("MCERunNet").methodinterface("setup", Nothing)
            ' A DC motor's armature (section 4), the bar-to-bar test (type 1), the span the new asset took, 12 bars (set-up
            ' item 20); the set-up the test selection hands on, from the data layer.
            Dim uuid = program.SelectNewAsset("Motor 10", 4, 1, 4)
            Dim setupData As DataSet = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim setup As New ZenroLin.Mce.Test.BarToBarTestSetup(setupData, ZenroLin.BelmemexSectionType.Armature, 4, 1)

            ' Message boxes answered on this thread: save, then OK.
            Dim shown As New List(Of String)
            Dim bars As Integer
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
                Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                window.Show()
                Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                ' Pause once the third bar shows.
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
                CObj(window).CloseFormStackable()
                Assert.True(window.IsDisposed, "the window did not close")
                ' The simulated tester's bar-to-bar resistance (1.305 ohm) on each bar read, span 12; the bars after stay empty.
                bars = readings.TakeWhile(Function(r) Not r.EndsWith("|")).Count
                Assert.InRange(bars, 3, 4)
                Assert.Equal(Enumerable.Range(1, 5).Select(Function(b) b & " to " & (b + 12) & "|" & If(b <= bars, "1.305", "")).ToArray, readings.ToArray)
            End Using
            Assert.Equal({"Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(2).ToArray)
            ' The test event, its span and its readings (bars and resistances).
            Assert.Equal(1, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(12.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 4063")))
            Assert.Equal(2, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data where raw_data is not null")))
            ' Reopened in the simplified viewer (component "1"'s data display of the test, as the simplified test history asks,
            ' by section id): the section (its name among the asset's sections) and span tested, the bars read.
            Dim args As New ZenroLin.TestDataIdentifierArgs With {.Selection = New ZenroLin.SelectionIdentifier(MceProgram.SiteCode, uuid),
                .SectionType = ZenroLin.BelmemexSectionType.Armature, .TestType = ZenroLin.BelmemexTestTypes.BAR_TO_BAR,
                .TestDate = CDate(program.Scalar("select gmt_event from belmemex_test_event")), .TechClass = ZenroLin.BelmemexTechClass.MCE}
            Dim viewer As Form = CType(program.Part.Component.DisplayDataInterface(args), Form)
            Dim viewed = CType(ProgramFixture.Member(viewer, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
            Assert.Equal("Armature|12", CType(ProgramFixture.Member(viewer, "lblValMotSect"), Label).Text & "|" & CType(ProgramFixture.Member(viewer, "lblValSpan"), Label).Text)
            Assert.Equal(Enumerable.Range(1, bars).Select(Function(b) b & " - " & (b + 12) & "|1.305").ToArray,
                         Enumerable.Range(1, viewed.RowCount - 1).Select(Function(r) viewed.Cells(r, 0).Text & "|" & viewed.Cells(r, 1).Text).ToArray)
            viewer.Dispose()
        End Using
    End Sub

End Class

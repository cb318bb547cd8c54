''' <summary>
''' The step voltage test as a user runs it: the command of component "1" opens the step voltage test window in the
''' main window; Test raises the supply to the start voltage over MCERunNet and the P-series tester stand-in and reads
''' the current every 5 s into the grid; Test again stops the run; closing the window saves the test through the
''' data layer over the SQL stand-in.
''' </summary>
Public Class StepVoltageTestRunTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    ''' <summary>Pumps this thread's messages (the test's timer, the message-box answerer's) until done() or the time is up.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub StepVoltageTest_FromComponent1_ReadsTheCurrentAtTheStartVoltage_StoppedAndSaved()
        Using program As New MceProgram
            ' A motor's stator (section 1), the step voltage test (type 9).
            Dim uuid = program.SelectNewAsset("Motor 8", 1, 9)
            ' The asset's test setup, as the test selection window reads it from the data layer.
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim readings As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showstepvoltagetest", Nothing)
                    Dim window As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StepVoltageTest")
                    Assert.True(window.Visible)
                    Dim test As Form = CType(window.GetType.GetProperty("TestForm").GetValue(window), Form)
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    Dim button = CType(Control(test, "ButtonTest"), Button)
                    button.PerformClick()
                    Assert.True(WaitFor(Function() sheet.Cells(2, 2).Text <> "", 20), "no second reading")
                    button.PerformClick()
                    For r As Integer = 1 To 2
                        readings.Add(sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text)
                    Next
                    window.Close()
                    Assert.True(window.IsDisposed, "the window did not close")
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            ' Start 500 V (nameplate below 1000 V: 500 to 1000 by 125), read every 5 s: the stand-in's winding (2200 MΩ to
            ' ground) draws 0.2273 µA; stopped after two readings.
            Assert.Equal({"500|0.2273", "500|0.2273"}, readings.ToArray)
            Assert.Equal({"User Stopped|User stopped test at 10 seconds.", "Save Test Data|Do you want to save the test data?", "Save Test Data|Step Voltage Save Completed"}, shown.Take(3).ToArray)
            ' The test event, its start voltage and its readings (voltages and currents).
            Assert.Equal(9, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(500.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 71")))
            Assert.Equal(2, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data where raw_data is not null")))
        End Using
    End Sub

End Class

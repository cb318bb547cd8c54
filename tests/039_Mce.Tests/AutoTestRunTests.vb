''' <summary>
''' The MCE auto test as a user runs it: the command of component "1" (menu MCE Auto Test) on a motor whose test
''' selection is the auto test asks for the test location and temperature, opens the standard test window as the auto
''' test; Test runs the standard test's readings and, the charge time being a PI's, the polarization index over
''' MCERunNet and the P-series tester stand-in; at its end the auto test saves both tests through the data layer
''' over the SQL stand-in without asking, and closes.
''' </summary>
Public Class AutoTestRunTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    ''' <summary>Pumps the window's messages until done() or the time is up.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub MceAutoTest_FromComponent1_RunsTheStandardTestAndPI_AndSavesBoth()
        Using program As New MceProgram
            ' A motor's stator (section 1) with the auto test (type 17) selected and its test location (the AC standard test
            ' has none).
            Dim uuid = program.SelectNewAsset("Motor 11", 1, 17)
            ' The asset's test set-up as the data layer gives it (the test selection hands on none): the motor's shipped
            ' set-up, the global values the Add Asset window gives it, with the auto test's charge time (set-up 17), a PI's.
            Dim asked As String = Nothing
            Dim temperature As String = Nothing
            Dim resistanceToGround As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showmceautotest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    Assert.StartsWith("MCE Auto Test", test.Text)
                    temperature = CType(Control(test, "tboxTemp"), TextBox).Text
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    ' The PI's 12th reading (60 s: the DA's and the resistance to ground's), then Stop.
                    Assert.True(WaitFor(Function() CInt(Control(test, "testsCompleted")) >= 12, 120), "the PI did not reach 60 s")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    resistanceToGround = sheet.Cells(17, 0).Text & "|" & sheet.Cells(17, 1).Text & "|" & sheet.Cells(17, 2).Text
                    CType(Control(test, "ButtonStop"), Button).PerformClick()
                    ' The auto test saves both tests and closes its window itself.
                    Assert.True(WaitFor(Function() test.IsDisposed, 30), "the auto test did not end")
                End Sub,
                Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormVerifyTestSettings" Then Return
                    asked = window.GetType.Name
                    ' 35 °C typed for the auto test.
                    CType(ProgramFixture.Member(window, "tboxTemp"), TextBox).Text = "35"
                    CType(ProgramFixture.Member(window, "btnOk"), Button).PerformClick()
                End Sub)
            ' Asked for the test location and temperature, then the voltage; stopped after the PI's first minute; saved without
            ' a question (then the program's fault zones and the question of a message on the test).
            Assert.Equal("FormVerifyTestSettings", asked)
            ' The standard test window takes the auto test's location and the temperature typed for it.
            Assert.Equal("35", temperature)
            Assert.Equal({"Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?",
                          "User Stopped|User stopped test at 60 seconds"}, shown.Take(2).ToArray)
            Assert.DoesNotContain(shown, Function(box) box.Contains("Save Failed") OrElse box.StartsWith("Save Test Data"))
            ' Two tests of the asset in the one run: the AC standard test (type 5) with its readings (resistance 1-2 as the
            ' stand-in's winding gives it) and the PI (type 2) with its voltage and its reading.
            ' Both saved at the location picked for the auto test (item 1).
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 5 and test_loc_item_id = 1", "@asset", New Guid(uuid))))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 2 and test_loc_item_id = 1", "@asset", New Guid(uuid))))
            Assert.Equal(1.305, CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 29")), 3)
            Assert.Equal(500.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 71 and test_type_id = 2")))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data r inner join meas_location l on r.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 1050 and r.raw_data is not null")))
            ' The resistance to ground, the PI's 60 s reading (the auto test's charge), in its row corrected to 40 °C from the
            ' 35 °C typed: 2200 x 2 ^ ((35 - 40) / 10) = 1555.6, to the hundred 1600 (was "none taken"); saved measured and
            ' corrected (types 50 and 15, lc_status 0) and so listed in the history (were 0 with lc_status 1: "Exception").
            Assert.Equal("Res. Ph 1 to Gnd|1600.000|Mohm", resistanceToGround)
            Assert.Equal({"2200.00", "1600.00"}, program.HistoryValues(uuid, 5).Take(2))
            ' Stopped at 60 s, its DA ratio (type 24, the 12th reading over the 6th: 2200 / 2200 = 1) saved as completed and
            ' its PI (56, the 120th over the 12th) not reached: saved as cancelled (status 1, lc_status 1) and so listed in
            ' the history (the PI was saved as completed, NaN).
            Assert.Equal({"1|0", "1|1"}, {24, 56}.Select(Function(mloc) String.Join("|", {"data_value", "lc_status"}.Select(Function(column) CStr(program.Scalar("select " & column & " from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = " & mloc & ")"))))).ToArray)
            Assert.Equal({"1.00", "User Cancelled"}, program.HistoryValues(uuid, 2))
        End Using
    End Sub

End Class

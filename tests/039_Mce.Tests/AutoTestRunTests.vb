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

    ''' <summary>
    ''' What the test selection window hands the auto test: the auto test's (type 17) and the AC standard test's (type 5)
    ''' set-up on the stator, a charge time (set-up 17) of 300 s (a PI), the voltage 500 V (15), and the test location.
    ''' </summary>
    Private Shared Function TestSetup() As DataSet
        Dim setup As New DataSet
        With setup.Tables.Add("q_belmemex_ts_num_data_by_asset").Columns
            .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("ts_nc_id") : .Add("eu_type_code") : .Add("data_value")
        End With
        setup.Tables(0).Rows.Add("1", "17", "17", "", "300")
        setup.Tables(0).Rows.Add("1", "17", "16", "41", "25")
        setup.Tables(0).Rows.Add("1", "5", "17", "", "300")
        setup.Tables(0).Rows.Add("1", "5", "15", "", "500")
        With setup.Tables.Add("q_belmemex_ts_test_locations_by_asset_id").Columns
            .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("test_loc_item_id")
        End With
        setup.Tables(1).Rows.Add("1", "17", "1")
        setup.Tables(1).Rows.Add("1", "5", "1")
        With setup.Tables.Add("q_belmemex_ts_list_values").Columns
            .Add("ts_list_id") : .Add("ts_list_value")
        End With
        setup.Tables(2).Rows.Add("15", "500")
        ' The places the leads can be put on (the motor's terminals), offered in the location question.
        With setup.Tables.Add("q_belmemex_test_locations_by_asset_id").Columns
            .Add("belmemex_as_sect_id", GetType(Integer)) : .Add("belmemex_tech_class_id", GetType(Integer)) : .Add("has_drive", GetType(Integer)) : .Add("test_loc_id", GetType(Integer))
        End With
        setup.Tables(3).Rows.Add(1, 1, 0, 1)
        With setup.Tables.Add("q_belmemex_test_loc_items_by_location").Columns
            .Add("test_loc_id", GetType(Integer)) : .Add("display", GetType(Integer)) : .Add("ordering_seq", GetType(Integer)) : .Add("name") : .Add("test_loc_item_id", GetType(Integer))
        End With
        setup.Tables(4).Rows.Add(1, 1, 1, "Motor terminals", 1)
        Return setup
    End Function

    <Fact>
    Public Sub MceAutoTest_FromComponent1_RunsTheStandardTestAndPI_AndSavesBoth()
        Using program As New MceProgram
            ' A motor's stator (section 1) with the auto test (type 17) selected.
            Dim uuid = program.SelectNewAsset("Motor 11", 1, 17)
            program.Part.Component.testSelection.test_setup = TestSetup()
            Dim asked As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showmceautotest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    Assert.StartsWith("MCE Auto Test", test.Text)
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    ' The PI's first reading (5 s), then Stop.
                    Assert.True(WaitFor(Function() CInt(Control(test, "testsCompleted")) >= 1, 60), "the PI did not start")
                    CType(Control(test, "ButtonStop"), Button).PerformClick()
                    ' The auto test saves both tests and closes its window itself.
                    Assert.True(WaitFor(Function() test.IsDisposed, 30), "the auto test did not end")
                End Sub,
                Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormVerifyTestSettings" Then Return
                    asked = window.GetType.Name
                    CType(ProgramFixture.Member(window, "btnOk"), Button).PerformClick()
                End Sub)
            ' Asked for the test location and temperature, then the voltage; stopped in the PI's first minute; saved without
            ' a question (then the program's fault zones and the question of a message on the test).
            Assert.Equal("FormVerifyTestSettings", asked)
            Assert.Equal({"Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?",
                          "User Stopped|User stopped test at 5 seconds"}, shown.Take(2).ToArray)
            Assert.DoesNotContain(shown, Function(box) box.Contains("Save Failed") OrElse box.StartsWith("Save Test Data"))
            ' Two tests of the asset in the one run: the AC standard test (type 5) with its readings (resistance 1-2 as the
            ' stand-in's winding gives it) and the PI (type 2) with its voltage and its reading.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 5", "@asset", New Guid(uuid))))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 2", "@asset", New Guid(uuid))))
            Assert.Equal(1.305, CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 29")), 3)
            Assert.Equal(500.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 71 and test_type_id = 2")))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data r inner join meas_location l on r.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 1050 and r.raw_data is not null")))
        End Using
    End Sub

End Class

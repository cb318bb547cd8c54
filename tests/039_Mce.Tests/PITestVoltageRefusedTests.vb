''' <summary>
''' The polarization index test at a voltage the tester refuses: the licence offers 5000 V, so the asset's 6000 V is
''' offered as set up; the P-series tester stand-in refuses the ramp past 5000 V, the window says the test is cancelled
''' with the program's own message, gives the Test button back, closes, and nothing is saved.
''' </summary>
Public Class PITestVoltageRefusedTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub PITest_VoltageRefusedByTheTester_CancelledClosedAndNotSaved()
        Using program As New MceProgram
            Dim uuid = program.SelectNewAsset("Motor 8", 1, 2)
            ' The voltages offered (list 15), the asset's PI voltage, 6000 V, and its test location.
            Dim setup As New DataSet
            With setup.Tables.Add("q_belmemex_ts_list_values").Columns
                .Add("ts_list_id") : .Add("ts_list_value")
            End With
            setup.Tables(0).Rows.Add("15", "1000")
            setup.Tables(0).Rows.Add("15", "6000")
            With setup.Tables.Add("q_belmemex_ts_num_data_by_asset").Columns
                .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("ts_nc_id") : .Add("data_value")
            End With
            setup.Tables(1).Rows.Add("1", "2", "15", "6000")
            With setup.Tables.Add("q_belmemex_ts_test_locations_by_asset_id").Columns
                .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("test_loc_item_id")
            End With
            setup.Tables(2).Rows.Add("1", "2", "1")
            program.Part.Component.testSelection.test_setup = setup
            Dim voltage As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showpolarizationindextest", Nothing)
                    Dim test As Form = Nothing
                    Assert.True(WaitFor(Function()
                                            test = MessageBoxAnswerer.OpenWindows().FirstOrDefault(Function(f) f.GetType.Name = "PITest")
                                            Return test IsNot Nothing AndAlso test.Visible
                                        End Function, 20), "the PI test window did not open")
                    Dim button = CType(Control(test, "ButtonTest"), Button)
                    Dim ended As Boolean = False
                    voltage = CType(Control(test, "cbVoltage"), ComboBox).Text
                    ' Test pressed on the window's thread; its steps (the refused ramp, the message, the discharge) end before the
                    ' window is closed, as a user closes it only once the message box is answered.
                    test.BeginInvoke(Sub()
                                         CType(Control(test, "cboTestLength"), ComboBox).SelectedIndex = 0
                                         button.PerformClick()
                                         ended = True
                                     End Sub)
                    Assert.True(WaitFor(Function() ended, 90), "the test did not end")
                    Assert.True(button.Enabled, "the Test button was not given back")
                    test.BeginInvoke(Sub() test.Close())
                    Assert.True(WaitFor(Function() Not MessageBoxAnswerer.OpenWindows().Contains(test), 30), "the window did not close")
                End Sub,
                Function(caption, text) DialogResult.OK, Nothing, 150000)
            Assert.Equal("6000", voltage)
            ' The program's own message for a start that failed, and no offer to save.
            Assert.Equal({"Test Cancelled|Tester not responding"}, shown.ToArray)
            Assert.Equal(0, CInt(program.Scalar("select count(*) from belmemex_test_event")))
        End Using
    End Sub

End Class

''' <summary>
''' The DC combo test as a user runs it: the command of component "1" (as its menu and the test selection send it)
''' opens the combo test window (a dialog) on a DC motor with an armature and a field; Test checks the leads and reads
''' the capacitance to ground, the resistance and inductance between the leads and the resistance to ground of the
''' armature, then switches the combo switch box (its stand-in, ComboBox.dll) to the field and tests it, over MCERunNet
''' and the P-series tester stand-in; Save stores both sections' tests through the data layer over the SQL stand-in.
''' </summary>
Public Class ComboTestRunTests

    <Fact>
    Public Sub DCComboTest_FromComponent1_TestsArmatureThenField_AndSavesBoth()
        Using program As New MceProgram
            ' A DC motor (asset type 4) with its armature (section 4) and field (section 5), each with the DC standard test
            ' (type 7); the asset's test set-up: each section's test location, the armature's (item 3) and the field's (4)
            ' picked, and each section's charge time of the resistance to ground, 5 s.
            Dim uuid = program.SelectNewAsset("DC Motor 2", 4, 7, 4)
            program.Exec("update ts_test_location set test_loc_item_id = 3 where asset_UUID = @asset;" &
                         "insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 7, 5, 1, 4, 1);" &
                         "update ts_asset_num_data set data_value = 5 where asset_UUID = @asset and ts_id in (select ts_id from ref_belmemex_ts_setup where test_type_id = 7 and ts_nc_id = 17)",
                         "@asset", New Guid(uuid), "@site", MceProgram.SiteCode)
            Dim grid As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showDCComboTest", Nothing)
                End Sub,
                Function(caption, text) If(caption = "Continue?" OrElse text.StartsWith("Do you want to save"), DialogResult.Yes, DialogResult.OK),
                Sub(window)
                    If window.GetType.Name <> "FormComboTest" Then Return
                    CType(ProgramFixture.Member(window, "btnRunTest"), Button).PerformClick()
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid.Add(sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text)
                    Next
                    CType(ProgramFixture.Member(window, "btnSave"), Button).PerformClick()
                    window.Close()
                End Sub)
            Console.WriteLine(String.Join(Environment.NewLine, shown))
            Console.WriteLine(String.Join(Environment.NewLine, grid))
            ' Each section's resistance to ground (the stand-in's insulation, 2200 MOhm) shown, and both tests read back
            ' from the database, each section's reading on its own location.
            Assert.Contains("Res. Lead 1 to Gnd|2200.00|Mohm", grid)
            Assert.Contains("Res. Lead 4 to Gnd|2200.00|Mohm", grid)
            ' Each winding's capacitance to ground, and its resistance and inductance between its leads (the armature on
            ' the tester's leads 1 and 2, the field on 1 and 3: the stand-in's 1.305 and 1.310 ohm, 17.323 and 17.420 mH).
            Assert.Equal({"Cap. Lead 1 to Gnd|24.500|pF", "Res. Lead 1 to Lead 2|1.305|ohms", "Ind. Lead 1 to Lead 2|17.323|mH"}, grid.Skip(4).Take(3).ToArray)
            Assert.Equal({"Cap. Lead 4 to Gnd|24.500|pF", "Res. Lead 4 to Lead 3|1.310|ohms", "Ind. Lead 4 to Lead 3|17.420|mH"}, grid.Skip(15).Take(3).ToArray)
            ' After the inductance each winding's leads are checked again (the second lead rows), and between its resistance
            ' and its inductance the tester shorts its supply twice, a magnetic discharge of 10 s each.
            Assert.Equal({"Res. Lead 1|0.630|ohms", "Res. Lead 2|0.640|ohms", "Lead Res. Gnd|0.660|ohms"}, grid.Skip(7).Take(3).ToArray)
            Assert.Equal({"Res. Lead 4|0.630|ohms", "Res. Lead 3|0.650|ohms", "Lead Res. Gnd|0.660|ohms"}, grid.Skip(18).Take(3).ToArray)
            Dim commands = program.TesterCommands.Select(Function(line) line.Split({"  <"}, StringSplitOptions.None)(0)).ToList
            For Each pair In {"12", "13"}
                Assert.Equal({"RES " & pair, "SHORT", "SHORT", "IND " & pair & ",1200", "LEAD 1"}, commands.Skip(commands.IndexOf("RES " & pair)).Take(5).ToArray)
            Next
            ' Each section's test saved once, at the location picked for it: the armature's 3, the field's 4.
            For Each section In {4, 5}
                Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 7 and belmemex_as_sect_id = @section", "@asset", New Guid(uuid), "@section", section)))
                Assert.Equal(section - 1, CInt(program.Scalar("select test_loc_item_id from belmemex_test_event where asset_UUID = @asset and test_type_id = 7 and belmemex_as_sect_id = @section", "@asset", New Guid(uuid), "@section", section)))
            Next
            Dim saved As Func(Of Integer, Double) = Function(mloc) CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = @mloc", "@mloc", mloc))
            Assert.Equal(2200.0, saved(4050))
            Assert.Equal(2200.0, saved(5050))
            Assert.Equal({24.5, 1.305, 17.323, 24.5, 1.31, 17.42}, {4088, 4029, 4038, 5088, 5029, 5038}.Select(Function(mloc) Math.Round(saved(mloc), 3)).ToArray)
        End Using
    End Sub

End Class

''' <summary>
''' The DC combo test as a user runs it: the command of component "1" (as its menu and the test selection send it)
''' opens the combo test window (a dialog) on a DC motor with an armature and a field; Test checks the leads and reads
''' the resistance to ground of the armature, then switches the combo switch box (its stand-in, ComboBox.dll) to the
''' field and tests it, over MCERunNet and the P-series tester stand-in; Save stores both sections' tests through the
''' data layer over the SQL stand-in.
''' </summary>
Public Class ComboTestRunTests

    <Fact>
    Public Sub DCComboTest_FromComponent1_TestsArmatureThenField_AndSavesBoth()
        Using program As New MceProgram
            ' A motor (the schema's asset type 1) with an armature (section 4) and a field (section 5), each with the DC
            ' standard test (type 7).
            program.Exec("insert into ref_belmemex_section (ref_belmemex_as_sect_id, belmemex_as_sect_name) values (4, 'Armature'), (5, 'Field');" &
                         "insert into ref_belmemex_as_sect_type (belmemex_as_sect_id, belmemex_as_type_id, ref_belmemex_as_sect_id, ref_belmemex_as_sect_name) values (4, 1, 4, 'Armature'), (5, 1, 5, 'Field');" &
                         "insert into ref_belmemex_test_type (test_type_id, test_name) values (7, 'DC Standard');" &
                         "insert into ref_belmemex_sect_test_type (belmemex_tech_class_id, test_type_id, belmemex_as_sect_Id, test_ordering_seq, section_ordering_seq, belmemex_as_type_id) values (1, 7, 4, 1, 2, 1), (1, 7, 5, 1, 3, 1)")
            ' The insulation's over-range at 500 V (P-series phase to ground, tech type 4; mloc type 56): 5000 MOhm.
            program.Exec("insert into ref_belmemex_tech_mloc_range (belmemex_mloc_type_id, belmemex_mloc_ovr_id, belmemex_tech_class_id, belmemex_tech_type_id, ref_value, ovr_value, plot_value, display, display_color, boundary) values (56, 1, 1, 4, '500', '5000', '5000', '>5000', '255,255,255', '1')")
            Dim uuid = program.SelectNewAsset("DC Motor 2", 4, 7)
            ' The DC standard test's set-up values and results (as the AC standard test's) on the armature, and on the field
            ' on locations of their own (mloc 600 + type); the PI's 56 (which the over-range list reads by).
            Dim setup = {13, 71, 39, 32}, results = {50, 15, 88, 29, 117, 118, 38, 119, 120, 7, 4, 3, 46, 56}
            program.AddTestLocations(uuid, 4, 7, setup, results)
            For Each type In setup.Concat(results)
                program.Exec("insert into meas_loc_type (ml_db_site, ml_db_id, ml_type_code) values ('BELMEMEX', 1, @id);" &
                             "insert into ref_belmemex_meas_loc (belmemex_mloc_id, belmemex_as_sect_id, ml_type_code, belmemex_mloc_type_id, ml_db_site, ml_db_id, eu_db_site, eu_db_id, eu_type_code, belmemex_ml_name) values (@id, 5, @id, @type, 'BELMEMEX', 1, 'BELMEMEX', 1, 1, @name)",
                             "@id", 600 + type, "@type", type, "@name", "MCE field " & type)
                If setup.Contains(type) Then
                    program.Exec("insert into ref_belmemex_test_event_num_prop (belmemex_mloc_id, ordering_seq, belmemex_as_sect_id, test_type_id) values (@id, @id, 5, 7)", "@id", 600 + type)
                Else
                    program.Exec("insert into ref_belmemex_test_mloc (belmemex_mloc_id, belmemex_as_sect_id, test_type_id, ordering_seq, mim_tech_id) values (@id, 5, 7, @id, 8);" &
                                 "insert into meas_location (UUID, lc_belmemex_mloc_id, meas_loc_site, asset_UUID, lc_belmemex_as_sect_id, ml_db_site, ml_db_id, ml_type_code, asset_org_site, rstat_type_code) values (newid(), @id, @site, @asset, 5, 'BELMEMEX', 1, @id, @site, 1)",
                                 "@id", 600 + type, "@site", MceProgram.SiteCode, "@asset", New Guid(uuid))
                End If
            Next
            ' The asset's test set-up: each section's charge time of the resistance to ground (setting 17), 5 s.
            program.Exec("insert into ref_belmemex_ts_nc_type (ts_nc_id, wv_ts_name, ts_point_name, ts_point_name_abbr, rstat_type_code) values (17, 'Charge Time', 'Charge Time', 's', 1);" &
                         "insert into ref_belmemex_ts_setup (ts_nc_id, test_type_id, ts_id, belmemex_as_sect_id, eu_db_site, eu_db_id, eu_type_code, ordering_seq, belmemex_as_type_id) values (17, 7, 704, 4, 'BELMEMEX', 1, 1, 1, 1), (17, 7, 705, 5, 'BELMEMEX', 1, 1, 1, 1);" &
                         "insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), 704, @asset, 5, @site, 1), (newid(), 705, @asset, 5, @site, 1)",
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
                End Sub, 150000)
            Console.WriteLine(String.Join(Environment.NewLine, shown))
            Console.WriteLine(String.Join(Environment.NewLine, grid))
            ' Each section's resistance to ground (the stand-in's insulation, 2200 MOhm) shown, and both tests read back
            ' from the database, each section's reading on its own location.
            Assert.Contains("Res. Lead 1 to Gnd|2200.00|Mohm", grid)
            Assert.Contains("Res. Lead 4 to Gnd|2200.00|Mohm", grid)
            For Each section In {4, 5}
                Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 7 and belmemex_as_sect_id = @section", "@asset", New Guid(uuid), "@section", section)))
            Next
            Dim saved As Func(Of Integer, Double) = Function(mloc) CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = @mloc", "@mloc", mloc))
            Assert.Equal(2200.0, saved(50))
            Assert.Equal(2200.0, saved(650))
        End Using
    End Sub

End Class

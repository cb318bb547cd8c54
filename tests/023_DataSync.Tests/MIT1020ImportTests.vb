''' <summary>
''' The MIT1020 PI/DA import (menu DataSync > Import MIT1020 PI/DA...): the tester's CSV export read into the selected
''' asset's PI test, behind the licence check as the main program loads the component, over the data layer and the SQL
''' Server stand-in.
''' </summary>
Public Class MIT1020ImportTests

    <Fact>
    Public Sub ACsvOfPIReadingsImportedFromTheMenuIsStoredAsTheAssetsPITest()
        ' The tester's export: one P.I. test at 500 V, a reading every 5 s.
        ImportIntoMotor2("P.I.,500,00:00:05,1500" & vbCrLf & "P.I.,500,00:00:10,2200" & vbCrLf & "P.I.,500,00:00:15,2600" & vbCrLf,
            Sub(program, asset, boxes)
                Dim db = ProgramBehindTheCheck.NetworkDatabase
                Assert.Equal({"Megger MIT1020 Import|Do you want to Import MIT1020 Data into this Asset - Motor 2", "PI Data Import|PI data import completed"}, boxes)
                ' The PI test of the stator: its set-up voltage, its length (three readings, one each 5 s) and the readings.
                Assert.Equal(1L, CLng(program.Scalar(db, "select count(*) from belmemex_test_event where asset_UUID = @a and test_type_id = 2 and belmemex_as_sect_id = 1", "@a", New Guid(asset))))
                ' At the location the settings window offers first: the one the asset's PI test is set up at.
                Assert.Equal(1L, CLng(program.Scalar(db, "select test_loc_item_id from belmemex_test_event where asset_UUID = @a", "@a", New Guid(asset))))
                Assert.Equal(500.0, CDbl(program.Scalar(db, "select data_value from belmemex_test_event_num_data where asset_UUID = @a and test_type_id = 2 and belmemex_mloc_id = 71", "@a", New Guid(asset))))
                Assert.Equal(15.0, CDbl(program.Scalar(db, "select data_value from belmemex_test_event_num_data where asset_UUID = @a and test_type_id = 2 and belmemex_mloc_id = 89", "@a", New Guid(asset))))
                Dim raw = CType(program.Scalar(db, "select r.raw_data from belmemex_sp_raw_data r join meas_location m on m.UUID = r.meas_loc_UUID where m.asset_UUID = @a and m.lc_belmemex_mloc_id = 1050", "@a", New Guid(asset)), Byte())
                Assert.Equal({1500.0F, 2200.0F, 2600.0F}, Enumerable.Range(0, 3).Select(Function(i) BitConverter.ToSingle(raw, i * 4)))
            End Sub)
    End Sub

    <Fact>
    Public Sub ACsvAtAVoltageWithNoOverRangeRowIsRefusedWithAMessage()
        ' A P.I. test at 10 kV: the over-range list has no row for that charge voltage.
        ImportIntoMotor2("P.I.,10000,00:00:05,1500" & vbCrLf & "P.I.,10000,00:00:10,2200" & vbCrLf & "P.I.,10000,00:00:15,2600" & vbCrLf,
            Sub(program, asset, boxes)
                Assert.Equal({"Megger MIT1020 Import|Do you want to Import MIT1020 Data into this Asset - Motor 2", "PI Data Import|Invalid import file."}, boxes)
                Assert.Equal(0L, CLng(program.Scalar(ProgramBehindTheCheck.NetworkDatabase, "select count(*) from belmemex_test_event where asset_UUID = @a", "@a", New Guid(asset))))
            End Sub)
    End Sub

    ''' <summary>
    ''' Writes the tester's export with the given P.I. rows, selects the motor "Motor 2" (its stator set up for the PI test)
    ''' and imports the file through the menu and the import settings window; check gets the program, the asset and the
    ''' message boxes shown.
    ''' </summary>
    Private Shared Sub ImportIntoMotor2(pi_rows As String, check As Action(Of ProgramBehindTheCheck, String, List(Of String)))
        Dim csv_file = Path.Combine(Path.GetTempPath(), "mit1020-" & Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllText(csv_file, "TESTTYPE,INITIALVOLTAGE,ELAPSEDT,OHMS" & vbCrLf & pi_rows)
        Try
            Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
                program.Form.ConstructUIMenus()
                program.Form.activeSelection.agent.agent_name = "Administrator"
                Dim asset = program.NewAsset("Motor 2")
                ' The motor's stator (section 1) set up for the PI test (type 2).
                program.Exec(ProgramBehindTheCheck.NetworkDatabase, "insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 2, 1, 1, 1, 1)",
                             "@asset", New Guid(asset), "@site", ProgramBehindTheCheck.SiteCode)
                ' The asset selected in the site navigator.
                program.Form.activeSelection.NodeType = "asset"
                program.Form.activeSelection.setSingleSelectMode()
                With program.Form.activeSelection.asset
                    .asset_UUID = asset
                    .asset_org_site = ProgramBehindTheCheck.SiteCode
                    .name = "Motor 2"
                    .as_db_site = "BELMEMEX"
                    .as_db_id = "1"
                    .as_type_code = "1"
                    .asset_segmentsite = ProgramBehindTheCheck.SiteCode
                    .asset_segment_uuid = program.VirtualSegment.ToString
                    .belmemex_as_type_id = "1"
                End With
                Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
                Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Import MIT1020 PI/DA...")

                check(program, asset, AssetPackageTests.WithFileDialog(program, csv_file, Sub() item.PerformClick(), "FormDataImportSettings", "ButtonOK"))
            End Using
        Finally
            File.Delete(csv_file)
        End Try
    End Sub

End Class

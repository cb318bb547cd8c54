''' <summary>The asset summary (command "assetSummary", as the Assets menu calls it) with its fault zones from component "Diagnostic".</summary>
Public Class AssetSummaryTests

    ''' <summary>A motor with a saved power test and its voltage imbalance: the shipped template rates Power Quality on it, its other zones are not tested.</summary>
    <Fact>
    Public Sub Summary_OfATestedMotor_ShowsItsLastTestAndFaultZone()
        ' The Using block disposes the program at the end of the test, even when an assert fails.
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = program.NewAsset("Motor 7", program.NewFolder("Line 2"))
            ' This is the motor's measurement location that the 1.5 reading below is stored on,
            ' with the same time stamp as the test event.
            Dim location = program.Location(asset_uuid, 82)
            ' The test event and the reading share one gmt_event, which ties the reading to this
            ' test. Test type 13 is the one listed as "Power".
            program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, lc_test_status, UUID, rstat_type_code) values (@asset, '2026-12-01 10:00:00', 13, 1, @site, 2, 1, @uuid, 1)",
                         "@asset", asset_uuid, "@site", ProgramBehindTheCheck.SiteCode, "@uuid", Guid.NewGuid.ToString)
            program.Exec("insert into mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code) values (@site, @location, '2026-12-01 10:00:00', 0, 1.5, 'BELMEMEX', 1, 1)",
                         "@site", ProgramBehindTheCheck.SiteCode, "@location", location)
            ' Its horsepower typed in its nameplate.
            program.Exec("update asset_num_data set data_value = 40 where asset_UUID = @uuid and an_type_code = @code", "@uuid", asset_uuid, "@code", program.HorsepowerCode)
            ' The selection event makes the motor the main window's active asset, which is what
            ' the assetSummary command summarizes.
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim tests As String() = Nothing, zones As String() = Nothing, plate As String() = Nothing
            ' Run returns every message box shown while the steps run, answering each with OK. The
            ' empty result below proves none appeared.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.AssetManager.methodInterface("assetSummary")
                    ' DoEvents lets the summary form finish loading before its controls are read.
                    Application.DoEvents()
                    Dim summary = ProgramBehindTheCheck.OpenForm("FormAssetSummary")
                    ' Test link texts are trimmed before the check, while zone texts are kept
                    ' exactly as shown.
                    tests = CType(ProgramBehindTheCheck.Member(summary, "GroupBoxLeft"), Control).Controls.OfType(Of LinkLabel)().Select(Function(l) l.Text.Trim).ToArray()
                    zones = CType(ProgramBehindTheCheck.Member(summary, "GroupFaultZone"), Control).Controls.OfType(Of LinkLabel)().Select(Function(l) l.Text).ToArray()
                    ' The nameplate beside them: the motor's items by name, with value and unit.
                    Dim sheet As Object = CType(CType(ProgramBehindTheCheck.Member(summary, "GroupBoxRight"), Control).Controls(0).Controls(0), Object).ActiveSheet
                    ' Each nameplate row becomes "name=value". An item with no value gives "name="
                    ' with nothing after it.
                    plate = Enumerable.Range(0, CInt(sheet.RowCount)).Select(Function(r) CStr(sheet.Cells(r, 0).Text) & "=" & CStr(sheet.Cells(r, 1).Text)).ToArray()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Contains("Power", tests)
            ' Assert.Equal compares element by element, so the zone links must come in the form's
            ' control order, not just be present.
            Assert.Equal({"Stator", "Insulation", "Power Circuit", "Air Gap", "Power Quality", "Not Tested", "Not Tested", "Not Tested", "Not Tested", "Normal"}, zones)
            ' Only horsepower was set, to 40, so it is the only item with a value and unit. The
            ' other nine are empty.
            Assert.Equal({"Horsepower=40 HP", "Voltage=", "Full Load Amps=", "Speed=", "Line Frequency=", "Kilowatts=", "Efficiency=", "Power Factor=", "Service Factor=", "Rotor Bars="}, plate)
        End Using
    End Sub

End Class

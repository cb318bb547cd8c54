Imports belmemex.util

''' <summary>Test Selection on the selected asset (the Assets menu's command testSelection), in the login's practice mode (no tester).</summary>
Public Class TestSelectionTests

    <Fact>
    Public Sub TestSelection_OpensOnTheFirstTest_WithItsPreTestNoteMadeForTheAsset()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = SeedAssetWithPreTestNote(program)
            Dim opened As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("testSelection", "AssetManager")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormTestSelection" Then Return
                    opened = {CStr(program.Form.activeSelection.test.test_type_id), CType(ProgramBehindTheCheck.Member(window, "rtbPreTestNotes"), RichTextBox).Text,
                              CStr(CType(ProgramBehindTheCheck.Member(window, "ButtonTest"), Button).Enabled)}
                    window.Close()
                End Sub)

            Assert.Empty(shown)
            Assert.Equal({"5", "Check the test leads and that the motor is de-energized.", "True"}, opened)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from asset_msgs where asset_UUID = @uuid", "@uuid", asset_uuid)))
        End Using
    End Sub

    <Fact>
    Public Sub TestSelection_PreTestNote_EditedAndSaved_IsThereWhenReopened()
        Using program As New ProgramBehindTheCheck()
            SeedAssetWithPreTestNote(program)
            Dim notes As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("testSelection", "AssetManager")
                    program.Form.executeMethod("testSelection", "AssetManager")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormTestSelection" Then Return
                    Dim note = CType(ProgramBehindTheCheck.Member(window, "rtbPreTestNotes"), RichTextBox)
                    notes.Add(note.Text)
                    If notes.Count = 1 Then
                        ' The user edits the note and clicks Save (the note loses its focus to the button).
                        note.Text = "Check the cable and the earth."
                        GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(note, {EventArgs.Empty})
                        CType(ProgramBehindTheCheck.Member(window, "BottonSave"), Button).PerformClick()
                    End If
                    window.Close()
                End Sub)

            Assert.Empty(shown)
            Assert.Equal({"Check the test leads and that the motor is de-energized.", "Check the cable and the earth."}, notes)
        End Using
    End Sub

    <Fact>
    Public Sub TestSelection_Test_HandsTheTestToComponent1()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = SeedAssetWithPreTestNote(program)
            ' The licence's MCE voltage limit and the login's preferences.
            program.Form.activeSelection.AppSecurity.Tables.Add("mce").Columns.Add("Voltage", GetType(Integer))
            program.Form.activeSelection.AppSecurity.Tables("mce").Rows.Add(5000)
            program.Form.ReloadPreferences()
            program.Form.getComponentRef("MCERunNet").Setup()
            ' Its nameplate as typed in the Nameplate tab and saved (460 V, 50 HP, 60 A full load: items 9, 8 and 10, which the MCE
            ' scales its readings by, stored under codes 98, 96 and 115), and its test location of the AC Standard test.
            For Each plate In {({98, 460}), ({96, 50}), ({115, 60})}
                program.Exec("update asset_num_data set data_value = @value, asset_org_site = @site where asset_UUID = @asset and an_type_code = @code",
                             "@code", plate(0), "@asset", asset_uuid, "@site", ProgramBehindTheCheck.SiteCode, "@value", plate(1))
            Next
            program.Exec("insert into ts_test_location (UUID, asset_UUID, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, rstat_type_code) values (newid(), @asset, @site, 5, 1, 1, 1, 1)", "@asset", asset_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("testSelection", "AssetManager")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name = "FormTestSelection" Then CType(ProgramBehindTheCheck.Member(window, "ButtonTest"), Button).PerformClick()
                End Sub)

            ' Component "1" (MCE) opened its AC Standard Test on the motor; the selection window closed.
            Assert.Empty(shown)
            Assert.StartsWith("AC Standard Test (Motor 4 - ", ProgramBehindTheCheck.OpenForm("StandardTest").Text)
            Assert.Null(ProgramBehindTheCheck.OpenForm("FormTestSelection"))
        End Using
    End Sub

    ''' <summary>
    ''' On the Power test (its stored set-up phase to ground) the user picks phase to phase, then clicks Reset: the set-up shown is
    ''' the stored one again (failed before: the new panel was built but never shown, the edited one stayed).
    ''' </summary>
    <Fact>
    Public Sub TestSelection_Reset_ShowsTheStoredPowerSetupAgain()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid = SeedAssetWithPreTestNote(program)
            ' Its power test set-up (test type 13, items 9 to 15): 60 Hz, CT and PT of 1, phase to ground, clockwise, 120 degrees, no missing current.
            For Each item In {({9, 60}), ({10, 1}), ({11, 1}), ({12, 0}), ({13, 0}), ({14, 0}), ({15, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(asset_uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            Dim configs As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("testSelection", "AssetManager")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormTestSelection" Then Return
                    Dim techs = CType(ProgramBehindTheCheck.Member(window, "TabTechClass"), TabControl)
                    Dim tests = CType(ProgramBehindTheCheck.Member(window, "ListTestType"), ListBox)
                    techs.SelectedTab = techs.TabPages.Cast(Of TabPage).Single(Function(page) page.Text = "EMAX")
                    tests.SelectedIndex = tests.FindStringExact(" Power")
                    Dim panel = CType(ProgramBehindTheCheck.Member(window, "PanelForms"), Panel)
                    Dim config = CType(panel.Controls.Find("cboPhaseConfig", True).Single, ComboBox)
                    configs.Add(config.Text)
                    config.SelectedIndex = 1
                    configs.Add(config.Text)
                    ProgramBehindTheCheck.Click(window, "ButtonReset")
                    configs.Add(panel.Controls.Find("cboPhaseConfig", True).Single.Text)
                    window.Close()
                End Sub)

            Assert.Empty(shown)
            Assert.Equal({"Phase to Ground", "Phase to Phase", "Phase to Ground"}, configs)
        End Using
    End Sub

    ''' <summary>An asset in a folder of the site, selected (the schema holds the pre-test note of its AC Standard test, 5); practice mode, the right to test.</summary>
    Private Function SeedAssetWithPreTestNote(program As ProgramBehindTheCheck) As String
        ' The site's enterprise and site numbers (the messages' keys are made from them); the system agent, author of the pre-test notes.
        program.Exec("update site set enterprise_id = 1, site_id = 1 where site_code = @site", "@site", ProgramBehindTheCheck.SiteCode)
        program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values ('00000000-0000-0000-0000-000000000000', 'BelmeMex', '000003F0066FD34F', 0, 1, '000003F0066FD34F', 1)")
        program.Exec("insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code) values ('00000000-0000-0000-0000-000000000000', 'belmemex', 'BelmeMex', '', 1)")
        ' What the check and the login give: the licence's tables (nothing locked out), practice mode, the right to test.
        program.Form.activeSelection.AppSecurity = program.Form.Licensing.LicenseDataset
        program.Form.activeSelection.isPractice = 1
        program.GrantRights(CType(1, agentRightsEnum))
        Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
        ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
            .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
        Return asset_uuid
    End Function

End Class

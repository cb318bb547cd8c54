''' <summary>The site's condition window opened from the Assets menu: its health-level list, its Unsaved Tests list and the delete of one of them.</summary>
Public Class SiteConditionTests

    <Fact>
    Public Sub UnsavedTests_ListsTheSitesUnsavedNetworkTest_AndDeletesIt()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.procstruct_layout, Global.belmemex.util.agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 5")
            Dim asset_uuid = program.NewAsset("Motor 9", folder)
            ' A power test of the motor taken over the network and not saved yet (status 0), and a saved one.
            program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, lc_test_status, asset_org_site, UUID) values (@a, '2024-03-01 10:00:00', 13, 1, 2, 0, @site, @u)",
                         "@a", Guid.Parse(asset_uuid), "@site", ProgramBehindTheCheck.SiteCode, "@u", Guid.NewGuid)
            ' The saved copy (status 1) must not be listed and must survive the delete, which the
            ' last two assertions check.
            program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, lc_test_status, asset_org_site, UUID) values (@a, '2024-02-01 10:00:00', 13, 1, 2, 1, @site, @u)",
                         "@a", Guid.Parse(asset_uuid), "@site", ProgramBehindTheCheck.SiteCode, "@u", Guid.NewGuid)
            ' Filled inside the lambda and read after Run returns.
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.OpenNavigatorAtSite()
                    program.AssetManager.methodInterface("siteCondition")
                    ' Pumps pending window messages so the window the command opened exists before
                    ' OpenForm looks for it.
                    Application.DoEvents()
                    Dim condition = ProgramBehindTheCheck.OpenForm("FormSiteCondition")
                    ' PerformClick raises the button's click as a user press would.
                    CType(ProgramBehindTheCheck.Member(condition, "btnUnsavedTests"), Button).PerformClick()
                    Application.DoEvents()
                    ' The list the button puts in the window's workspace (the last one opened).
                    Dim list = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType.Name = "FormAssetHealth")
                    ' _dsAssetList is read through Member. Its "data" table holds one row per
                    ' listed test, with AssetName and TestType columns.
                    Dim data = CType(ProgramBehindTheCheck.Member(list, "_dsAssetList"), DataSet).Tables("data")
                    listed = data.Rows.Cast(Of DataRow).Select(Function(r) r("AssetName").ToString & " " & r("TestType").ToString).ToArray()
                    ' The user selects the test's row, then Delete Test.
                    ProgramBehindTheCheck.Member(list, "_ssAssetList").AddSelection(0, 0, 1, 1)
                    ' Delete Test acts on the grid row selected just before. The Yes answer
                    ' confirms the question.
                    ProgramBehindTheCheck.Click(list, "btnEAMDeleteTest")
                End Sub, Function(caption, text) DialogResult.Yes)

            ' Only the status 0 test is listed; the saved one is left out.
            Assert.Equal({"Motor 9 Power"}, listed)
            Assert.Equal({"Delete Test|Delete the selected unsaved test?"}, shown)
            ' No unsaved row remains anywhere in the table.
            Assert.Equal(0L, CLng(program.Scalar("select count(*) from belmemex_test_event where lc_test_status = 0")))
            ' One row is left for the motor: the saved test.
            Assert.Equal(1L, CLng(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @a", "@a", Guid.Parse(asset_uuid))))
        End Using
    End Sub

    ''' <summary>The Severe button of the site's condition lists the site's tested motors at that level, one row each.</summary>
    <Fact>
    Public Sub SevereButton_ListsTheSitesTestedMotorsAtThatLevel()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.procstruct_layout, Global.belmemex.util.agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 5")
            Dim severe = program.NewAsset("Motor 1", folder)
            Dim good = program.NewAsset("Motor 2", folder)
            ' Only Motor 1's health level is changed. Motor 2 keeps the level a new asset gets,
            ' which the next test shows as Good.
            program.Exec("update asset set lc_health_level_id = 2 where UUID = @a", "@a", Guid.Parse(severe))
            ' Each motor has a saved EMAX test and the severe one also an MCE test (the list has one row a motor).
            For Each test In {(severe, 2, "2024-03-01 10:00:00"), (severe, 1, "2024-03-02 10:00:00"), (good, 2, "2024-03-01 10:00:00")}
                ' Each tuple is asset, tech class and event time. The severe motor's two tests
                ' differ only in class and time, so the list must fold them into one row and take
                ' each date column from its own class.
                program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, lc_test_status, asset_org_site, UUID) values (@a, @t, 13, 1, @c, 1, @site, @u)",
                             "@a", Guid.Parse(test.Item1), "@t", test.Item3, "@c", test.Item2, "@site", ProgramBehindTheCheck.SiteCode, "@u", Guid.NewGuid)
            Next
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.OpenNavigatorAtSite()
                    program.AssetManager.methodInterface("siteCondition")
                    Application.DoEvents()
                    ProgramBehindTheCheck.Click(ProgramBehindTheCheck.OpenForm("FormSiteCondition"), "btnSevere")
                    Dim list = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType.Name = "FormAssetHealth")
                    Dim data = CType(ProgramBehindTheCheck.Member(list, "_dsAssetList"), DataSet).Tables("data")
                    ' Joining five columns with "|" checks name, health text, folder and both
                    ' last-test dates in one comparison.
                    listed = data.Rows.Cast(Of DataRow).Select(Function(r) r("AssetName").ToString & "|" & r("Health").ToString & "|" & r("AssetLocation").ToString & "|" & r("LastMCETestDateGMT").ToString & "|" & r("LastEmaxTestDateGMT").ToString).ToArray()
                End Sub, Function(caption, text) DialogResult.OK)

            ' No message box appeared while the list was built.
            Assert.Empty(shown)
            ' Motor 1 once, with its folder and its last MCE and EMAX tests; not Motor 2 (Good).
            Assert.Equal({"Motor 1|Severe|Line 5|2024-03-02 10:00:00.000|2024-03-01 10:00:00.000"}, listed)
        End Using
    End Sub

    ''' <summary>
    ''' Not Tested lists the site's motors with no test (a new one is Good); No Condition the tested ones at Not Assigned (not the
    ''' severe one), each with its folder.
    ''' </summary>
    <Fact>
    Public Sub NotTestedAndNoConditionButtons_ListTheSitesUntestedAndUnratedMotors()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(Global.belmemex.util.agentRightsEnum.procstruct_layout, Global.belmemex.util.agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 5")
            program.NewAsset("Motor 1", folder)
            Dim unrated = program.NewAsset("Motor 2", folder)
            Dim severe = program.NewAsset("Motor 3", folder)
            ' Motor 3 gets a set level and Motor 2 the level the No Condition list shows as Not
            ' Assigned.
            program.Exec("update asset set lc_health_level_id = 2 where UUID = @a", "@a", Guid.Parse(severe))
            program.Exec("update asset set lc_health_level_id = 0 where UUID = @a", "@a", Guid.Parse(unrated))
            ' Only Motor 2 and Motor 3 get a saved test, so Motor 1 stays untested.
            For Each tested In {unrated, severe}
                program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, lc_test_status, asset_org_site, UUID) values (@a, '2024-03-01 10:00:00', 13, 1, 2, 1, @site, @u)",
                             "@a", Guid.Parse(tested), "@site", ProgramBehindTheCheck.SiteCode, "@u", Guid.NewGuid)
            Next
            Dim not_tested As String() = Nothing, no_condition As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.OpenNavigatorAtSite()
                    program.AssetManager.methodInterface("siteCondition")
                    Application.DoEvents()
                    Dim condition = ProgramBehindTheCheck.OpenForm("FormSiteCondition")
                    ' A local function clicks one button and reads the latest FormAssetHealth.
                    ' Last picks the newest window, so each button's list is read from its own
                    ' window even if earlier ones remain open.
                    Dim listed = Function(button As String) As String()
                                     ProgramBehindTheCheck.Click(condition, button)
                                     Dim list = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType.Name = "FormAssetHealth")
                                     Dim data = CType(ProgramBehindTheCheck.Member(list, "_dsAssetList"), DataSet).Tables("data")
                                     Return data.Rows.Cast(Of DataRow).Select(Function(r) r("AssetName").ToString & "|" & r("Health").ToString & "|" & r("AssetLocation").ToString & "|" & r("LastEmaxTestDateGMT").ToString).ToArray()
                                 End Function
                    not_tested = listed("btnNotTested")
                    no_condition = listed("btnNoCondition")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' Motor 1 has no test, so its EMAX date is empty and the row ends with a bare
            ' separator.
            Assert.Equal({"Motor 1|Good|Line 5|"}, not_tested)
            ' Motor 3 is tested and has a set level, so it appears in neither list.
            Assert.Equal({"Motor 2|Not Assigned|Line 5|2024-03-01 10:00:00.000"}, no_condition)
        End Using
    End Sub

End Class

''' <summary>The site's condition window opened from the Assets menu: its Unsaved Tests list and the delete of one of them.</summary>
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
            program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, lc_test_status, asset_org_site, UUID) values (@a, '2024-02-01 10:00:00', 13, 1, 2, 1, @site, @u)",
                         "@a", Guid.Parse(asset_uuid), "@site", ProgramBehindTheCheck.SiteCode, "@u", Guid.NewGuid)
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.OpenNavigatorAtSite()
                    program.AssetManager.methodInterface("siteCondition")
                    Application.DoEvents()
                    Dim condition = ProgramBehindTheCheck.OpenForm("FormSiteCondition")
                    CType(ProgramBehindTheCheck.Member(condition, "btnUnsavedTests"), Button).PerformClick()
                    Application.DoEvents()
                    ' The list the button puts in the window's workspace (the last one opened).
                    Dim list = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType.Name = "FormAssetHealth")
                    Dim data = CType(ProgramBehindTheCheck.Member(list, "_dsAssetList"), DataSet).Tables("data")
                    listed = data.Rows.Cast(Of DataRow).Select(Function(r) r("AssetName").ToString & " " & r("TestType").ToString).ToArray()
                    ' The user selects the test's row, then Delete Test.
                    ProgramBehindTheCheck.Member(list, "_ssAssetList").AddSelection(0, 0, 1, 1)
                    ProgramBehindTheCheck.Click(list, "btnEAMDeleteTest")
                End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Equal({"Motor 9 Power"}, listed)
            Assert.Equal({"Delete Test|Delete the selected unsaved test?"}, shown)
            Assert.Equal(0L, CLng(program.Scalar("select count(*) from belmemex_test_event where lc_test_status = 0")))
            Assert.Equal(1L, CLng(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @a", "@a", Guid.Parse(asset_uuid))))
        End Using
    End Sub

End Class

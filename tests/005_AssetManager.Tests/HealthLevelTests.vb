Imports belmemex.util

''' <summary>
''' The health level change that the testers' windows open after a test ("showhealthlevel" asked of component "AssetManager"
''' by name), in the simplified program (suite "simple" of its registry file), for the asset chosen in its asset list.
''' </summary>
Public Class HealthLevelTests

    <Fact>
    Public Sub ShowHealthLevel_AnotherLevelChosen_Update_StoresItOnTheAsset()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.AssetScheduleUpdate)
            ' The suite the registry file of a simplified installation names.
            ProgramFixture.SetField(program.Form, "_suiteName", "simple")
            Dim folder = program.NewFolder("Line 3")
            Dim asset_uuid = program.NewAsset("Pump 2", folder)
            Dim current As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    ' The asset chosen in the simplified program's asset list.
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                        .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
                    program.AssetManager.methodInterface("showhealthlevel", Nothing)
                    Application.DoEvents()
                    Dim change = ProgramBehindTheCheck.OpenForm("FormChangeHealthLevel")
                    current = CType(ProgramBehindTheCheck.Member(change, "lblCurrentCC"), Label).Text
                    ProgramBehindTheCheck.Click(change, "btnWarning")
                    ProgramBehindTheCheck.Click(change, "btnUpdateHealth")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal("Good", current)
            ' Caution (3) stored on the asset, its history row written, and the level the program shows for the asset.
            Assert.Equal(3L, CLng(program.Scalar("select lc_health_level_id from asset where UUID = @a", "@a", Guid.Parse(asset_uuid))))
            Assert.Equal("Caution", program.Scalar("select t.name from asset_health h join health_level_type t on t.UUID = h.health_level_UUID where h.asset_UUID = @a", "@a", Guid.Parse(asset_uuid)))
            Assert.Equal("3", program.Form.activeSelection.asset.lc_health_level_id)
        End Using
    End Sub

End Class

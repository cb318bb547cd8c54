''' <summary>
''' The rules the component's commands check before they open a window, reached as the main program's
''' menus reach them: methodInterface of the component the registry file loaded.
''' </summary>
Public Class SelectionRuleTests

    <Fact>
    Public Sub AssetCommands_WithNoAssetSelected_SayAnAssetIsNeeded()
        Using program As New ProgramBehindTheCheck()
            program.Form.activeSelection.NodeType = "site"

            Dim shown = MessageBoxAnswerer.Run(Sub() program.AssetManager.methodInterface("assetSummary"), Function(caption, text) DialogResult.OK)

            Assert.Equal({"No Asset Selected|You must first select an asset!"}, shown)
        End Using
    End Sub

    <Fact>
    Public Sub AssetCommand_OnAnAssetDeletedMeanwhile_SaysItIsDeleted()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid As String = program.NewAsset("Motor 9", program.NewFolder("Line 9"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            ' Another user removes the motor after this user chose it.
            program.Exec("delete from asset where UUID = @uuid", "@uuid", asset_uuid)

            Dim shown = MessageBoxAnswerer.Run(Sub() program.AssetManager.methodInterface("assetSummary"), Function(caption, text) DialogResult.OK)

            Assert.Equal({"Deleted Asset|This Asset has been deleted"}, shown)
            Assert.Null(ProgramBehindTheCheck.OpenForm("FormAssetSummary"))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveAsset_WithoutTheRightAtTheAssetsSite_IsRefused()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid As String = program.NewAsset("Motor 9", Guid.NewGuid.ToString.ToUpper)
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})

            ' The agent logged in has no rights group (agentrights.initialize found none).
            Dim shown = MessageBoxAnswerer.Run(Sub() program.AssetManager.methodInterface("removeAsset"), Function(caption, text) DialogResult.OK)

            Assert.Equal({"Insufficient Rights|You do not have the rights to remove an asset from this site"}, shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from asset where UUID = @uuid", "@uuid", asset_uuid)))
        End Using
    End Sub

End Class

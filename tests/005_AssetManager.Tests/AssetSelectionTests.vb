''' <summary>
''' The asset chosen elsewhere (the Analyst GUI raises ZenroLin.Events.AssetSelectionEvents) reaches the
''' main window's active selection only through AssetManager, which subscribes to the event when the main
''' program creates it from the registry file.
''' </summary>
Public Class AssetSelectionTests

    <Fact>
    Public Sub AnAssetChosenThroughTheSelectionEvent_BecomesTheMainWindowsActiveAsset()
        Using program As New ProgramBehindTheCheck()
            Dim asset_uuid As String = program.NewAsset("Motor 7", Guid.NewGuid.ToString.ToUpper)

            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})

            Dim active = program.Form.activeSelection
            Assert.Equal("asset", active.NodeType)
            Assert.Equal(asset_uuid, active.asset.asset_UUID, StringComparer.OrdinalIgnoreCase)
            Assert.Equal("Motor 7", active.asset.name)
        End Using
    End Sub

End Class

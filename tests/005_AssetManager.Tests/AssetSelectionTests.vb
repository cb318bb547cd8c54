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

    ''' <summary>
    ''' The component's AssetChange after the active asset was set without a notice (updateAssetActiveSelections, no
    ''' notification): the open navigator shows the new asset's folder (the change's own broadcast had marked the asset
    ''' as seen, and the update that follows it stopped with no window updated).
    ''' </summary>
    <Fact>
    Public Sub AssetChange_OfAnAssetSetWithoutNotice_ShowsItsFolderInTheNavigator()
        Using program As New ProgramBehindTheCheck()
            program.NewAsset("Motor 7", program.NewFolder("Line 1"))
            Dim motor = program.NewAsset("Motor 8", program.NewFolder("Line 2"))
            Dim shown_folder As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 1")
                    ProgramBehindTheCheck.GetField(program.AssetManager, "_assetInterface").updateAssetActiveSelections(ProgramBehindTheCheck.SiteCode, motor, False)
                    program.AssetManager.methodInterface("AssetChange")
                    Application.DoEvents()
                    shown_folder = CType(ProgramBehindTheCheck.Member(navigator, "TreeViewSegment"), TreeView).SelectedNode.Text
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal("Line 2", shown_folder)
        End Using
    End Sub

End Class

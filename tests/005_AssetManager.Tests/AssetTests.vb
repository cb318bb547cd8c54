' Each test builds a program with a folder and an asset, then drives the site navigator as a user
' would inside MessageBoxAnswerer.Run: open it, click the folder, pick an item from the asset's
' menu and press OK on the form that opens. Run answers every message box with Yes and returns
' each one shown as "caption|text". The database rows are then checked directly with Scalar.
' Rights are granted before the navigator is opened.
Imports belmemex.util

''' <summary>Assets removed and moved through the site navigator's folder tree and asset list, saved through the data layer.</summary>
Public Class AssetTests

    <Fact>
    Public Sub RemoveAsset_FromTheAssetListsMenu_Confirmed_DeletesTheAssetAndItsSchedules()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, CType(15, agentRightsEnum))
            Dim folder = program.NewFolder("Line 1")
            Dim asset_uuid = program.NewAsset("Pump 3", folder)
            ' A schedule row tied to the asset, so the count below can show that the delete
            ' removes schedules as well as the asset row.
            program.Exec("insert into as_schedule (asset_UUID, asset_org_site, user_tag_ident) values (@uuid, @site, 'Monthly')", "@uuid", asset_uuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 1")
                    ' The asset row only exists in the list of the folder clicked just before, so
                    ' the folder click has to come first.
                    ProgramBehindTheCheck.AssetMenu(navigator, "Pump 3", "Delete Asset")
                    ProgramBehindTheCheck.Click(ProgramBehindTheCheck.OpenForm("FormRemoveAsset"), "btnOK")
                End Sub, Function(caption, text) DialogResult.Yes)

            ' Both boxes must appear in this order: first the confirmation, which is answered Yes,
            ' and then the completion notice.
            Assert.Equal({"Delete Asset|Do you want to delete this asset?", "Delete Completed|Delete has been completed."}, shown)
            Assert.Equal(0, CInt(program.Scalar("select count(*) from asset where UUID = @uuid", "@uuid", asset_uuid)))
            Assert.Equal(0, CInt(program.Scalar("select count(*) from as_schedule where asset_UUID = @uuid", "@uuid", asset_uuid)))
            ' A count of zero means the asset's folder link row is gone entirely, not just marked
            ' as removed.
            Assert.Equal(0, CInt(program.Scalar("select count(*) from asset_on_segment where asset_UUID = @uuid", "@uuid", asset_uuid)))
        End Using
    End Sub

    <Fact>
    Public Sub MoveAsset_ToAFolderClickedInTheTree_PutsTheAssetOnThatFolder()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim from_folder = program.NewFolder("Line 6")
            Dim to_folder = program.NewFolder("Line 7")
            Dim asset_uuid = program.NewAsset("Blower 2", from_folder)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 6")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Blower 2", "Move Asset")
                    ' This folder click comes after Move Asset is chosen, so it picks the target
                    ' folder and does not open a new asset list.
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 7")
                    ProgramBehindTheCheck.Click(ProgramBehindTheCheck.OpenForm("FormMoveAsset"), "btnOK")
                End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Empty(shown)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from asset_on_segment where asset_UUID = @uuid and gmt_removed is null", "@uuid", asset_uuid)))
            ' The GUID text is compared without regard to case, so the test does not depend on how
            ' the database formats it.
            Assert.Equal(to_folder, program.Scalar("select segment_uuid from asset_on_segment where asset_UUID = @uuid and gmt_removed is null", "@uuid", asset_uuid).ToString, StringComparer.OrdinalIgnoreCase)
        End Using
    End Sub

End Class

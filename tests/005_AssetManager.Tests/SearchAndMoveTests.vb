' Drives the asset component's Search, Move Folder and Move Asset windows the way a user would,
' through ProgramBehindTheCheck. Each test grants the two rights, builds folders and assets in the
' test database, then runs its clicks inside MessageBoxAnswerer.Run. Inside Run it opens the
' navigator, calls methodInterface with a command name, finds the window by its type name and
' clicks its controls. Run answers each message box with the given DialogResult and returns the
' boxes shown as "caption|text" strings, so refusals are checked in the order they appeared.
' Afterwards the segment_child, asset_on_segment and asset rows show what the window stored.
Imports belmemex.util

''' <summary>The search by name (Assets menu's Search), the move of a folder under another segment and the move windows' refusals.</summary>
Public Class SearchAndMoveTests

    <Fact>
    Public Sub Search_ByName_ListsTheFolderAndTheMotor_AndSelectsTheMotorClicked()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 20")
            program.Exec("update segment_child set segment_uuid = @hall where child_segment_uuid = @line", "@hall", program.NewFolder("Hall 2"), "@line", folder)
            ' This folder's name also contains "motor 20", so the search lists a folder hit ahead
            ' of the motor. Pump 20B does not match and must not appear.
            program.NewFolder("Motor 20 bay")
            Dim motor = program.NewAsset("Motor 20A", folder)
            program.NewAsset("Pump 20B", folder)
            Dim listed As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.OpenNavigatorAtSite()
                    program.AssetManager.methodInterface("showSearch")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormSearch")
                    ' The lower-case text against "Motor 20A" and "Motor 20 bay" shows the search
                    ' matching names regardless of case.
                    CType(ProgramBehindTheCheck.Member(window, "TextBox1"), TextBox).Text = "motor 20"
                    ProgramBehindTheCheck.Click(window, "ButtonSearch")
                    Dim list = CType(ProgramBehindTheCheck.Member(window, "ListView1"), ListView)
                    For Each item As ListViewItem In list.Items
                        ' Column 0 is the kind and column 1 the name, giving entries such as
                        ' "Folder Motor 20 bay".
                        listed.Add(item.Text & " " & item.SubItems(1).Text)
                    Next
                    ' Row 1 is the motor because the folder hit comes first. Selecting it and
                    ' raising OnClick reaches the window's click handler without a mouse.
                    list.Items(1).Selected = True
                    ProgramBehindTheCheck.RaiseOn(list, "OnClick", EventArgs.Empty)
                    ' Sub-item 3 holds the location path of the clicked row.
                    listed.Add(list.Items(1).SubItems(3).Text)
                End Sub, Function(caption, text) DialogResult.OK)

            ' An empty join means no message box appeared at all.
            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal({"Folder Motor 20 bay", "Motor Motor 20A", "Hall 2\Line 20"}, listed)
            ' The click moved the program's active selection to the motor's asset node; the UUID
            ' comparison ignores letter case.
            Assert.Equal("asset", program.Form.activeSelection.nodeType)
            Assert.Equal(motor, program.Form.activeSelection.asset.asset_UUID, StringComparer.OrdinalIgnoreCase)
        End Using
    End Sub

    <Fact>
    Public Sub MoveFolder_UnderAnotherFolderChosenInTheNavigator_StoresTheNewParent()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim hall = program.NewFolder("Hall 3")
            Dim line = program.NewFolder("Line 30")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ' The folder clicked before the command is the one to move; the destination is
                    ' clicked only once the window is open.
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 30")
                    program.AssetManager.methodInterface("moveSegment")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormMoveSegment")
                    ProgramBehindTheCheck.ClickFolder(navigator, "Hall 3")
                    ProgramBehindTheCheck.Click(window, "btnOK")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            ' Exactly one active link (rstat_type_code = 1) must remain, so the move replaced the
            ' parent instead of adding a second one.
            Assert.Equal(1, CInt(program.Scalar("select count(*) from segment_child where child_segment_uuid = @uuid and rstat_type_code = 1", "@uuid", line)))
            Assert.Equal(hall, program.Scalar("select segment_uuid from segment_child where child_segment_uuid = @uuid and rstat_type_code = 1", "@uuid", line).ToString, StringComparer.OrdinalIgnoreCase)
        End Using
    End Sub

    ''' <summary>
    ''' Move Folder refuses, each with its message: a segment clicked as destination (at once) and OK with none set, the folder
    ''' itself, one of its own folders, a folder deleted meanwhile; a folder outside it is then taken.
    ''' </summary>
    <Fact>
    Public Sub MoveFolder_Refusals_ThenAFolderOutsideItIsTaken()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim hall = program.NewFolder("Hall 3")
            ' Bay 1 is placed under Hall 3 so it can be offered as one of the moved folder's own
            ' folders.
            program.Exec("update segment_child set segment_uuid = @hall where child_segment_uuid = @bay", "@hall", hall, "@bay", program.NewFolder("Bay 1"))
            ' Changing Drive 7's site and type columns makes the window treat it as a segment, not
            ' a folder; the string is not interpreted here.
            program.Exec("update segment set sg_db_site = '0000000000000000', sg_type_code = 0 where segment_UUID = @uuid", "@uuid", program.NewFolder("Drive 7"))
            Dim gone = program.NewFolder("Line 8")
            Dim line = program.NewFolder("Line 30")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Hall 3")
                    program.AssetManager.methodInterface("moveSegment")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormMoveSegment")
                    For Each destination In {"Drive 7", "Hall 3", "Bay 1", "Line 8", "Line 30"}
                        ProgramBehindTheCheck.ClickFolder(navigator, destination)
                        ' Deleting between the click and OK shows the destination is checked again
                        ' when OK is pressed.
                        If destination = "Line 8" Then program.Exec("delete from segment where segment_UUID = @uuid", "@uuid", gone)
                        ProgramBehindTheCheck.Click(window, "btnOK")
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"Move Folder|You can not move a folder under a segment.", "Move Folder|Please select a destination in the Site Navigator.",
                          "Move Folder|Please select a different destination.", "Move Folder|You can not move a folder under one of its own folders.",
                          "Invalid Location|The destination location no longer exists."}, shown)
            Assert.Equal(line, program.Scalar("select segment_uuid from segment_child where child_segment_uuid = @uuid and rstat_type_code = 1", "@uuid", hall).ToString, StringComparer.OrdinalIgnoreCase)
        End Using
    End Sub

    ''' <summary>
    ''' Move Asset refuses, each with its message: the command with a folder selected, OK with no destination, the asset's own
    ''' folder, a folder deleted meanwhile; moved to another folder, its M-TAP link is offered for unlinking (Yes: unlinked).
    ''' </summary>
    <Fact>
    Public Sub MoveAsset_Refusals_ThenTheMoveUnlinksItsMtap()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            ' The Pdl object is given the active selection's agent before its setAssetMTapID call
            ' below.
            program.Pdl.setAgent = program.Form.activeSelection.agent
            Dim line7 = program.NewFolder("Line 7")
            Dim gone = program.NewFolder("Line 8")
            Dim asset_uuid = program.NewAsset("Blower 2", program.NewFolder("Line 6"))
            ' Links Blower 2 to an MTAP ID so the successful move has a link to offer for
            ' unlinking; the final check expects the column back at 0.
            program.Pdl.setAssetMTapID(ProgramBehindTheCheck.SiteCode, asset_uuid, "4711")
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 6")
                    program.AssetManager.methodInterface("moveAsset")
                    ' Opening Move Asset from Blower 2's own menu selects the asset and opens the
                    ' window.
                    ProgramBehindTheCheck.AssetMenu(navigator, "Blower 2", "Move Asset")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormMoveAsset")
                    ' OK before any destination is clicked gives the second message.
                    ProgramBehindTheCheck.Click(window, "btnOK")
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 8")
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 6")
                    ProgramBehindTheCheck.Click(window, "btnOK")
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 8")
                    ' Removed after being clicked and before OK, so OK finds the destination gone.
                    program.Exec("delete from segment where segment_UUID = @uuid", "@uuid", gone)
                    ProgramBehindTheCheck.Click(window, "btnOK")
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 7")
                    ProgramBehindTheCheck.Click(window, "btnOK")
                End Sub, Function(caption, text) DialogResult.Yes)

            Assert.Equal({"No Asset Selected|You must first select an asset!", "Move Asset|Please select a destination folder in the Site Navigator.",
                          "Move Asset|The asset is already in this folder.", "Invalid Location|The destination location no longer exists.",
                          "Unlink MTAP?|Do you want to Unlink the asset from its currently linked to MTAP ID?"}, shown)
            Assert.Equal(0, CInt(program.Scalar("select lc_mtap_id from asset where UUID = @uuid", "@uuid", asset_uuid)))
            Assert.Equal(line7, program.Scalar("select segment_uuid from asset_on_segment where asset_UUID = @uuid and gmt_removed is null", "@uuid", asset_uuid).ToString, StringComparer.OrdinalIgnoreCase)
        End Using
    End Sub

End Class

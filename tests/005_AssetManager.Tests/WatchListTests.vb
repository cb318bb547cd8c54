Imports belmemex.util

''' <summary>The watch lists, opened from the main program's Assets menu: a list made in the window, an asset put on it and taken off.</summary>
Public Class WatchListTests

    ''' <summary>The rows the window's list shows, their cells joined.</summary>
    Private Shared Function ListedRows(window As Form) As String()
        Dim sheet = ProgramBehindTheCheck.Member(window, "fpList").ActiveSheet
        Dim rows As New List(Of String)
        For row = 0 To sheet.RowCount - 1
            Dim cells As New List(Of String)
            For column = 0 To sheet.ColumnCount - 1
                cells.Add(CStr(sheet.Cells(row, column).Text))
            Next
            rows.Add(String.Join("|", cells))
        Next
        Return rows.ToArray()
    End Function

    ''' <summary>
    ''' The user selects an asset in the navigator, opens Assets > Watch Lists, creates a list (its dialog), adds the
    ''' asset and saves: the list shows the asset and the database keeps it; closes the window, opens it again and selects
    ''' the list in its tree: the saved list shows its asset, and File > Print Preview shows it in the report component's
    ''' watch list report; then selects its row, removes and saves.
    ''' </summary>
    <Fact>
    Public Sub AnAssetPutOnANewWatchList_IsShownAndSaved_AndRemovedFromIt()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.createWatchlist)
            Dim folder = program.NewFolder("Line 5")
            Dim asset_uuid = program.NewAsset("Motor 3", folder)
            ' The motor has a saved EMAX test.
            program.Exec("insert into belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, lc_test_status, UUID, rstat_type_code) values (@asset, '2024-03-01 10:00:00', 13, 1, @site, 2, 1, @uuid, 1)",
                         "@asset", Guid.Parse(asset_uuid), "@site", ProgramBehindTheCheck.SiteCode, "@uuid", Guid.NewGuid)
            GiveWarningReference(program)
            SignInOnTheSite(program)
            Dim after_add As String() = Nothing, read_back As String() = Nothing, after_remove As String() = Nothing, saved_items As String = Nothing
            Dim printed As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                    SelectAssetRow(navigator, "Motor 3")
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Watch Lists").PerformClick()
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormWatchList")
                    ProgramBehindTheCheck.Click(window, "btnAddList")
                    ProgramBehindTheCheck.Click(window, "btnAddItem")
                    ProgramBehindTheCheck.Click(window, "btnUpdateList")
                    after_add = ListedRows(window)
                    saved_items = CStr(program.Scalar("select cast(data_value as varchar(4000)) from belmemex_watch_list where name = 'Line 5 motors'"))
                    ' The user closes the window, opens it again from the menu and selects the saved list in its tree.
                    window.Close()
                    Application.DoEvents()
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Watch Lists").PerformClick()
                    Application.DoEvents()
                    window = ProgramBehindTheCheck.OpenForm("FormWatchList")
                    Dim tree = CType(ProgramBehindTheCheck.Member(window, "TreeViewLeft"), TreeView)
                    tree.SelectedNode = FindNode(tree.Nodes, "Line 5 motors")
                    Application.DoEvents()
                    read_back = ListedRows(window)
                    ' File > Print Preview: the report's preview shows the list; the user adds a comment (File > Add Comment),
                    ' exports it to HTML and closes it.
                    Dim menu_bar = CType(ProgramBehindTheCheck.Member(window, "_menuBar"), MenuStrip)
                    menu_bar.Items.OfType(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)()).Single(Function(m) m.Text = "Print Preview").PerformClick()
                    Application.DoEvents()
                    Dim preview = ProgramBehindTheCheck.OpenForm("FormMultiPageReportPreview")
                    CType(ProgramBehindTheCheck.Member(preview, "remarks"), MenuItem).PerformClick()
                    Dim html = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".html")
                    ProgramBehindTheCheck.Member(preview, "Viewer1").Report.exportHTML(html)
                    preview.Close()
                    printed = File.ReadAllText(html)
                    File.Delete(html)
                    ' The user selects the asset's row, Remove, then Save.
                    ProgramBehindTheCheck.Member(window, "fpList").ActiveSheet.AddSelection(0, 0, 1, 1)
                    ProgramBehindTheCheck.Click(window, "btnRemoveItem")
                    ProgramBehindTheCheck.Click(window, "btnUpdateList")
                    after_remove = ListedRows(window)
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    If dialog.GetType.Name = "FormWatchListTemplate" Then
                        CType(ProgramBehindTheCheck.Member(dialog, "textName"), TextBox).Text = "Line 5 motors"
                        CType(ProgramBehindTheCheck.Member(dialog, "ButtonApply"), Button).PerformClick()
                    ElseIf dialog.GetType.Name = "RemarksDialog" Then
                        CType(ProgramBehindTheCheck.Member(dialog, "remarksBox"), TextBox).Text = "Checked on the round"
                        CType(ProgramBehindTheCheck.Member(dialog, "Button1"), Button).PerformClick()
                    End If
                End Sub)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Single(after_add)
            Assert.Contains("|Motor 3|", after_add(0))
            Assert.Contains(asset_uuid, saved_items, StringComparison.OrdinalIgnoreCase)
            Assert.Single(read_back)
            Assert.Contains("|Motor 3|", read_back(0))
            Assert.Contains("Motor 3", printed)
            ' Its last EMAX test, in the list and in the report.
            Assert.Contains("|03/01/2024 10:00:00|No MCE|", read_back(0))
            Assert.Contains("03/01/2024 10:00:00", printed)
            Assert.Contains("Line 5 motors", printed)
            Assert.Contains("Checked on the round", printed)
            Assert.Empty(after_remove)
            Assert.DoesNotContain(asset_uuid, CStr(program.Scalar("select cast(data_value as varchar(4000)) from belmemex_watch_list where name = 'Line 5 motors'")), StringComparison.OrdinalIgnoreCase)
        End Using
    End Sub

    ''' <summary>
    ''' The user's saved list with its asset, the asset's row selected: Edit > Delete Selected WatchList asks to delete the list
    ''' (answered No here), and does not take the selected asset off the list.
    ''' </summary>
    <Fact>
    Public Sub EditMenusDeleteSelectedWatchList_AsksToDeleteTheList_NotItsSelectedAsset()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.createWatchlist)
            program.NewAsset("Motor 3", program.NewFolder("Line 5"))
            GiveWarningReference(program)
            SignInOnTheSite(program)
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                    SelectAssetRow(navigator, "Motor 3")
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Watch Lists").PerformClick()
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormWatchList")
                    ProgramBehindTheCheck.Click(window, "btnAddList")
                    ProgramBehindTheCheck.Click(window, "btnAddItem")
                    ProgramBehindTheCheck.Click(window, "btnUpdateList")
                    ProgramBehindTheCheck.Member(window, "fpList").ActiveSheet.AddSelection(0, 0, 1, 1)
                    Dim menu_bar = CType(ProgramBehindTheCheck.Member(window, "_menuBar"), MenuStrip)
                    Dim edit_menu = menu_bar.Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Edit")
                    edit_menu.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = "Delete Selected WatchList").PerformClick()
                    Application.DoEvents()
                    listed = ListedRows(window)
                End Sub, Function(caption, text) If(caption = "Confirm Delete", DialogResult.No, DialogResult.OK),
                Sub(dialog)
                    If dialog.GetType.Name = "FormWatchListTemplate" Then
                        CType(ProgramBehindTheCheck.Member(dialog, "textName"), TextBox).Text = "Line 5 motors"
                        CType(ProgramBehindTheCheck.Member(dialog, "ButtonApply"), Button).PerformClick()
                    End If
                End Sub)

            Assert.Single(shown)
            Assert.StartsWith("Confirm Delete|Do you want to delete the selected watch list?", shown(0))
            ' The question shows the list's summary.
            Assert.Contains("Name : Line 5 motors", shown(0))
            Assert.Single(listed)
            Assert.Contains("|Motor 3|", listed(0))
        End Using
    End Sub

    ''' <summary>
    ''' A second list made in the window after a first one, its name typed with a trailing blank: each list is saved under
    ''' its own id with its own asset (the second starts empty, not with the first one's items) and shows that asset once saved.
    ''' </summary>
    <Fact>
    Public Sub ASecondWatchList_MadeAfterTheFirst_IsSavedAndReadBackWithItsOwnAsset()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.createWatchlist)
            Dim folder = program.NewFolder("Line 5")
            Dim first_asset = program.NewAsset("Motor 3", folder)
            Dim second_asset = program.NewAsset("Motor 4", folder)
            GiveWarningReference(program)
            SignInOnTheSite(program)
            Dim names As New Queue(Of String)({"Line 5 motors", "Line 5 spares "})
            Dim shown_rows As New List(Of String())
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 5")
                    SelectAssetRow(navigator, "Motor 3")
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Watch Lists").PerformClick()
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormWatchList")
                    ' Each time: a new list (its dialog), then the asset picked in the navigator's list, Add and Save.
                    For Each asset_name In {"Motor 3", "Motor 4"}
                        ProgramBehindTheCheck.Click(window, "btnAddList")
                        PickAssetRow(navigator, asset_name)
                        ProgramBehindTheCheck.Click(window, "btnAddItem")
                        ProgramBehindTheCheck.Click(window, "btnUpdateList")
                        shown_rows.Add(ListedRows(window))
                    Next
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    If dialog.GetType.Name = "FormWatchListTemplate" Then
                        CType(ProgramBehindTheCheck.Member(dialog, "textName"), TextBox).Text = names.Dequeue()
                        CType(ProgramBehindTheCheck.Member(dialog, "ButtonApply"), Button).PerformClick()
                    End If
                End Sub)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal(2L, CLng(program.Scalar("select count(distinct watch_list_id) from belmemex_watch_list where rtrim(name) in ('Line 5 motors', 'Line 5 spares')")))
            Dim saved_first = CStr(program.Scalar("select cast(data_value as varchar(4000)) from belmemex_watch_list where name = 'Line 5 motors'"))
            Dim saved_second = CStr(program.Scalar("select cast(data_value as varchar(4000)) from belmemex_watch_list where rtrim(name) = 'Line 5 spares'"))
            Assert.Contains(first_asset, saved_first, StringComparison.OrdinalIgnoreCase)
            Assert.DoesNotContain(second_asset, saved_first, StringComparison.OrdinalIgnoreCase)
            Assert.Contains(second_asset, saved_second, StringComparison.OrdinalIgnoreCase)
            Assert.DoesNotContain(first_asset, saved_second, StringComparison.OrdinalIgnoreCase)
            Assert.Single(shown_rows(0))
            Assert.Contains("|Motor 3|", shown_rows(0)(0))
            Assert.Single(shown_rows(1))
            Assert.Contains("|Motor 4|", shown_rows(1)(0))
        End Using
    End Sub

    ''' <summary>
    ''' An asset added from a model (Assets > Add Asset From Model..., on the folder of the asset selected in the navigator) joins a new
    ''' watch list as one the Add Asset window adds does: the user picks it, Watch Lists, a new list, Add and Save.
    ''' </summary>
    <Fact>
    Public Sub AnAssetAddedFromAModel_JoinsANewWatchList()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset, agentRightsEnum.createWatchlist)
            program.NewAsset("Motor 3", program.NewFolder("Line 6"))
            ' A model of the induction motor type, as the add-model window stores it.
            program.Exec("insert into model (model_id, model_db_site, model_db_id, as_type_code, as_db_site, as_db_id, user_tag_ident, rstat_type_code) values (7, @site, 1, 1, 'BELMEMEX', 1, 'Pump 200 hp', 1)", "@site", ProgramBehindTheCheck.SiteCode)
            SignInOnTheSite(program)
            Dim listed As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 6")
                    SelectAssetRow(navigator, "Motor 3")
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Add Asset From Model...").PerformClick()
                    Application.DoEvents()
                    Dim add_window = ProgramBehindTheCheck.OpenForm("FormAddAssetFromModel")
                    Dim types = CType(ProgramBehindTheCheck.Member(add_window, "ComboBoxAssetType"), ComboBox)
                    types.SelectedIndex = types.Items.Cast(Of Object)().ToList().FindIndex(Function(t) t.ToString = "Induction Motor")
                    Application.DoEvents()
                    CType(ProgramBehindTheCheck.Member(add_window, "ComboBoxModel"), ComboBox).SelectedIndex = 0
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(add_window, "TextBoxTemplateName"), TextBox), "Pump 11")
                    ProgramBehindTheCheck.Click(add_window, "ButtonOk")
                    PickAssetRow(navigator, "Pump 11")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Watch Lists").PerformClick()
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormWatchList")
                    ProgramBehindTheCheck.Click(window, "btnAddList")
                    ProgramBehindTheCheck.Click(window, "btnAddItem")
                    ProgramBehindTheCheck.Click(window, "btnUpdateList")
                    listed = ListedRows(window)
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(dialog)
                    If dialog.GetType.Name = "FormWatchListTemplate" Then
                        CType(ProgramBehindTheCheck.Member(dialog, "textName"), TextBox).Text = "Line 6 pumps"
                        CType(ProgramBehindTheCheck.Member(dialog, "ButtonApply"), Button).PerformClick()
                    End If
                End Sub)

            Assert.Equal("Asset Created|Asset created successfully!", String.Join(" / ", shown))
            Dim asset_uuid = CStr(program.Scalar("select cast(UUID as varchar(40)) from asset where user_tag_ident = 'Pump 11'"))
            Assert.Equal(7L, CLng(program.Scalar("select model_id from asset_model where asset_UUID = @uuid", "@uuid", asset_uuid)))
            Assert.Single(listed)
            Assert.Contains("|Pump 11|", listed(0))
            Assert.Contains(asset_uuid, CStr(program.Scalar("select cast(data_value as varchar(4000)) from belmemex_watch_list where name = 'Line 6 pumps'")), StringComparison.OrdinalIgnoreCase)
        End Using
    End Sub

    ''' <summary>
    ''' The warning reference that the Add Asset window gives each asset it adds (its type's global limits: lc_aa_tmp_id the
    ''' type's id, lc_aa_local_as 1), which the watch list reads with each asset's health.
    ''' </summary>
    Private Shared Sub GiveWarningReference(program As ProgramBehindTheCheck)
        program.Exec("update asset set lc_aa_tmp_id = 1, lc_aa_local_as = 1")
    End Sub

    ''' <summary>The node of a tree that shows the text, at any depth.</summary>
    Private Shared Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The signed-in agent as the database holds it (an account as the account manager makes it): its account, its logon and the site it may use.</summary>
    Private Shared Sub SignInOnTheSite(program As ProgramBehindTheCheck)
        program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', '0000000000000000', 1, 3, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
        program.Exec("insert into belmemex_agent (agent_uuid, logon, rstat_type_code) values (@agent, 'jdoe', 1)", "@agent", program.AgentUuid)
        program.Exec("insert into agent_on_site (agent_uuid, site_code, org_agent_site, lc_status, rstat_type_code) values (@agent, @site, @site, 1, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
    End Sub

    ''' <summary>
    ''' The user picks an asset's row in the navigator's list (the list is squeezed to no width beside the watch lists, so
    ''' the row is selected as the navigator's own mouse handler does it: the row, then its selection handler).
    ''' </summary>
    Private Shared Sub PickAssetRow(navigator As Form, asset_name As String)
        Dim spread As Control = CType(ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets"), Control)
        Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
        For row = 0 To sheet.RowCount - 1
            For column = 0 To sheet.ColumnCount - 1
                If sheet.Cells(row, column).Text <> asset_name Then Continue For
                ProgramFixture.Invoke(navigator, "clearAssetListSelection")
                ProgramFixture.Invoke(navigator, "selectAssetsInList", row, 1, -1, -1)
                ProgramFixture.Invoke(navigator, "fpsSegmentsAndAssets_Event_SelectionChanged", Nothing, Nothing)
                Application.DoEvents()
                Return
            Next
        Next
        Throw New InvalidOperationException("No row of the list shows " & asset_name)
    End Sub

    ''' <summary>The user right-clicks an asset's row in the navigator's list: it becomes the selection (the menu that opens is left).</summary>
    Private Shared Sub SelectAssetRow(navigator As Form, asset_name As String)
        Dim spread As Control = CType(ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets"), Control)
        Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
        For row = 0 To sheet.RowCount - 1
            For column = 0 To sheet.ColumnCount - 1
                If sheet.Cells(row, column).Text <> asset_name Then Continue For
                Dim cell = CType(ProgramFixture.Invoke(spread, "CellRect", row, column), Drawing.Rectangle)
                ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0))
                Application.DoEvents()
                Return
            Next
        Next
        Throw New InvalidOperationException("No row of the list shows " & asset_name)
    End Sub

End Class

Imports belmemex.util

''' <summary>The warning templates, from the main program's Assets menu (Manage Warning Templates...): a template made, its levels changed and saved;
''' and a template assigned to an asset (the command the test history's menu sends).</summary>
Public Class WarningTemplateTests

    <Fact>
    Public Sub ManageTemplates_AddedTemplate_KeepsItsChangedAlarmLevel()
        Using program As New ProgramBehindTheCheck()
            ' The logged-in agent, the template's author.
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim tree_nodes As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageTemplates(program)
                    ' Add: the add-template window names the template for the type and saves it; the tree shows it, chosen.
                    ClickToolBar(manager, "Add")
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    For Each type_node As TreeNode In tree.Nodes
                        tree_nodes.Add(type_node.Text)
                        tree_nodes.AddRange(type_node.Nodes.Cast(Of TreeNode)().Select(Function(n) type_node.Text & "/" & n.Text))
                    Next
                    ' The EMAX tab's first warning point (voltage imbalance) is shown; its alarm level typed in and saved with OK.
                    ProgramBehindTheCheck.ShowTabOfPoint(manager, "VoltLtLFundRMSImbal_13")
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(manager, "TextBoxAlarmAbove5"), TextBox), "4")
                    ProgramBehindTheCheck.Click(manager, "ButtonOk")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormAddTemplate" Then Return
                    ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxAssetType", "Induction Motor")
                    CType(ProgramBehindTheCheck.Member(window, "TextBoxTemplateName"), TextBox).Text = "Pumps"
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                    If window.Visible Then window.Close()
                End Sub)

            Assert.Empty(shown)
            Assert.Equal({"Induction Motor", "Induction Motor/Pumps"}, tree_nodes.Where(Function(n) n.StartsWith("Induction Motor")))
            Dim saved As New DataSet
            saved.ReadXml(New MemoryStream(CType(program.Scalar("select data_value from aa_user_global where tmp_name = 'Pumps'"), Byte())))
            Assert.Equal("4", saved.Tables(0).Select("belmemex_mloc_id = '82' and calc_type_id = '5'").Single()("value"))
        End Using
    End Sub

    <Fact>
    Public Sub AssignTemplate_ChosenTemplate_IsTheAssetsWarningReference()
        Using program As New ProgramBehindTheCheck()
            ' The right to assign assets to templates.
            program.GrantRights(CType(17, agentRightsEnum))
            AddTemplate(program)
            Dim asset_uuid = program.NewAsset("Motor 9", program.NewFolder("Line 5"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim offered As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.Form.executeMethod("templateWarningSettingsAsset", "AssetManager")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormTempWarningSettings")
                    offered = CType(ProgramBehindTheCheck.Member(window, "ComboBoxTemplate"), ComboBox).Items.Cast(Of Object)().Select(Function(i) CStr(i.Text)).ToArray()
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal({"Pumps"}, offered)
            Assert.Equal("0", program.Scalar("select lc_aa_local_as from asset where UUID = @uuid", "@uuid", asset_uuid))
            Assert.Equal(7, CInt(program.Scalar("select lc_aa_tmp_id from asset where UUID = @uuid", "@uuid", asset_uuid)))
        End Using
    End Sub

    ''' <summary>The logged-in agent (the templates' author) and his template "Pumps" (id 7) of the induction motor, as the add-template
    ''' window stores it (alarm above 4 on voltage imbalance).</summary>
    Private Shared Sub AddTemplate(program As ProgramBehindTheCheck)
        program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
        Dim limits = BelmemexDataset.GetUserInnerAADataset()
        limits.Tables(0).Rows.Add(82, 10, 5, 1, "4", Nothing, Nothing, 1)
        program.Exec("insert into aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, tmp_id, user_defined, date_created, data_value, rstat_type_code) values (7, 1, @agent, @site, 'Pumps', 1, 1, '2026-12-01T08:00:00', @data, 1)",
                     "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode, "@data", General.DataSetToByteArray(limits))
    End Sub

    <Fact>
    Public Sub ManageTemplates_CopiedTemplateKeepsItsLevels_DeletedOneIsGone()
        Using program As New ProgramBehindTheCheck()
            AddTemplate(program)
            Dim tree_nodes As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageTemplates(program)
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    ' Copy: the template chosen in the tree, copied under the name the copy window proposes.
                    Dim motor = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Induction Motor")
                    tree.SelectedNode = motor.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Pumps")
                    Application.DoEvents()
                    ClickToolBar(manager, "Copy")
                    ' Delete: the original chosen again and deleted (the question answered Yes).
                    tree.SelectedNode = motor.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Pumps")
                    Application.DoEvents()
                    ClickToolBar(manager, "Delete")
                    For Each type_node As TreeNode In tree.Nodes
                        tree_nodes.AddRange(type_node.Nodes.Cast(Of TreeNode)().Select(Function(n) type_node.Text & "/" & n.Text))
                    Next
                End Sub, Function(caption, text) If(caption = "Delete Template" AndAlso text.StartsWith("Do you want"), DialogResult.Yes, DialogResult.OK),
                Sub(window)
                    If window.GetType.Name <> "FormCopyTemplate" Then Return
                    CType(window.AcceptButton, Button).PerformClick()
                    If window.Visible Then window.Close()
                End Sub)

            Assert.Equal({"Delete Template|Do you want to delete ""Pumps"" ?", "Delete Template|Delete complete."}, shown)
            Assert.Equal({"Induction Motor/Copy of Pumps"}, tree_nodes)
            Assert.Equal(0, CInt(program.Scalar("select count(*) from aa_user_global where tmp_name = 'Pumps' and rstat_type_code = 1")))
            Dim copied As New DataSet
            copied.ReadXml(New MemoryStream(CType(program.Scalar("select data_value from aa_user_global where tmp_name = 'Copy of Pumps' and rstat_type_code = 1"), Byte())))
            Assert.Equal("4", copied.Tables(0).Select("belmemex_mloc_id = '82' and calc_type_id = '5'").Single()("value"))
        End Using
    End Sub

    ''' <summary>
    ''' A template's fault zone Ctrl-clicked off in its list, then Ctrl released: nothing is selected, and the window stays
    ''' with its fault zones listed (reading the selection's first item threw out of the key handler).
    ''' </summary>
    <Fact>
    Public Sub ManageTemplates_FaultZoneDeselectedWithCtrlClick_KeyReleased_KeepsItsZonesListed()
        Using program As New ProgramBehindTheCheck()
            AddTemplate(program)
            Dim listed As Integer
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageTemplates(program)
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    Dim motor = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Induction Motor")
                    tree.SelectedNode = motor.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Pumps")
                    Application.DoEvents()
                    Dim zones = CType(ProgramBehindTheCheck.Member(manager, "lvFZ"), ListView)
                    zones.SelectedItems.Cast(Of ListViewItem)().ToList().ForEach(Sub(i) i.Selected = False)
                    ProgramBehindTheCheck.RaiseOn(zones, "OnKeyUp", New KeyEventArgs(Keys.ControlKey))
                    listed = If(manager.Visible, zones.Items.Count, -1)
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal(CInt(program.Scalar("select count(*) from ref_belmemex_faultzone")), listed)
        End Using
    End Sub

    ''' <summary>
    ''' Manage Warning Templates' Add for the DC motor and the wound-rotor motor (each ended in "Error in adding template.": the schema
    ''' had no global warning set of theirs): each template is saved and shows its type's points; Edit Template opens on the DC
    ''' motor's, then on the wound-rotor motor's when the user picks that type (it threw on an empty list of points).
    ''' </summary>
    <Fact>
    Public Sub ManageTemplates_TemplatesOfTheDCAndWoundRotorMotors_ShowTheirPoints_AndOpenInEditTemplate()
        Using program As New ProgramBehindTheCheck()
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim asset_uuid = program.NewAsset("Motor 4", program.NewFolder("Line 2"))
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = asset_uuid})
            Dim types As New Queue(Of String)({"DC Motor", "Wound Rotor Motor"})
            Dim seen As New List(Of String)
            Dim points = Function(window As Form) String.Join(",", ProgramBehindTheCheck.AllListViews(window).Where(Function(l) TypeOf l.Parent Is TabPage AndAlso l.Parent.Text <> "").SelectMany(Function(l) l.Items.Cast(Of ListViewItem)().Select(Function(i) l.Parent.Text & "/" & i.Text)))
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageTemplates(program)
                    ClickToolBar(manager, "Add")
                    ClickToolBar(manager, "Add")
                    ' Each new template chosen in the tree shows its points on its technologies' tabs.
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    For Each type_name In {"DC Motor", "Wound Rotor Motor"}
                        tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = type_name).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = type_name & " drives")
                        Application.DoEvents()
                        seen.Add(points(manager))
                    Next
                    manager.Close()
                    ' Edit Template opens on the first type (the DC motor); the user picks the wound-rotor motor.
                    program.Form.executeMethod("editTempWarningSettingsAsset", "AssetManager")
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormEditTempWarningSettings")
                    seen.Add(points(window))
                    ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxAssetType", "Wound Rotor Motor")
                    seen.Add(points(window))
                    window.Close()
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormAddTemplate" Then Return
                    Dim type_name = types.Dequeue()
                    ProgramBehindTheCheck.ChooseInCombo(window, "ComboBoxAssetType", type_name)
                    CType(ProgramBehindTheCheck.Member(window, "TextBoxTemplateName"), TextBox).Text = type_name & " drives"
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                    If window.Visible Then window.Close()
                End Sub)

            Assert.Empty(shown)
            ' The induction motor's points that the type's tests have: the standard test's resistive imbalance and phase
            ' resistance (the DC motor's on its armature and field), the DC power test's voltage and current imbalance.
            Assert.Equal({"MCE/ResistanceImbalance,MCE/Res12,EMAX/VoltLtLFundRMSImbal_13,EMAX/CurrentFundRMSImbal_47,MCE/ResistanceImbalance,MCE/Res12",
                          "MCE/ResistanceImbalance,MCE/Res12",
                          "Armature/VoltLtLFundRMSImbal_13,Armature/CurrentFundRMSImbal_47,Armature/ResistanceImbalance,Armature/Res12,Field/ResistanceImbalance,Field/Res12",
                          "Stator/ResistanceImbalance,Stator/Res12"}, seen)
        End Using
    End Sub

    Private Shared Function OpenManageTemplates(program As ProgramBehindTheCheck) As Form
        program.Form.ConstructUIMenus()
        Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
        program.Form.Show()
        assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Manage Warning Templates...").PerformClick()
        Application.DoEvents()
        Return ProgramBehindTheCheck.OpenForm("FormManageTemplates")
    End Function

    ''' <summary>Clicks a button of a window's toolbar, as the user does.</summary>
    Private Shared Sub ClickToolBar(window As Form, text As String)
        Dim bar = CType(ProgramBehindTheCheck.Member(window, "ToolBar1"), ToolBar)
        Dim button = bar.Buttons.Cast(Of ToolBarButton)().Single(Function(b) b.Text = text)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(bar, {New ToolBarButtonClickEventArgs(button)})
        Application.DoEvents()
    End Sub

End Class

''' <summary>
''' Component AccountManager as the main program loads it in its account-manager mode (registry Req\mcegoldam.reg),
''' behind the licence check, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class AccountManagerTests

    <Fact>
    Public Sub TheAccountManagerModeStartsTheAccountNavigatorWithTheAccountsByRoleGroupsAndSites()
        Using program As New ProgramBehindTheCheck()
            program.StartUpComponents()

            ' The navigator opens in the main window (an MDI child).
            Dim navigator = program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager")
            Assert.Equal("Account Navigator", navigator.Text)
            Dim tree = CType(navigator.Controls.Find("TreeViewManager", True).Single(), TreeView)
            Dim root = tree.Nodes.Cast(Of TreeNode)().Single()
            Assert.Equal({"Accounts", "Enterprise Groups", "Sites"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
            ' The accounts are listed by their roles (the database's role types).
            Assert.Equal({"Global Administrator", "Administrator", "User"}, root.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TheNavigatorListsEverySiteWithItsGroups()
        Using program As New ProgramBehindTheCheck()
            ' A second site of the enterprise with its virtual segment, each site with a group.
            program.Exec("insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code, enterprise_id, lc_virtual_sg) values (@site, 'Depot', 'Depot', @site, 1, 2, 1, 1008, @sg);" &
                         "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg, 'Depot', 1, 1);" &
                         "insert into segment_on_site (site_code, segment_UUID) values (@site, @sg);" &
                         "insert into agent_group (agent_group_id, belmemex_agent_group_type_id, name, group_description) values (1, 0, 'Testers', ''), (2, 0, 'Fitters', '');" &
                         "insert into agent_group_on_site (agent_group_id, site_code, agent_group_name, group_description) values (1, @plant, 'Testers', ''), (2, @site, 'Fitters', '')",
                         "@site", "000003F000000002", "@sg", Guid.NewGuid, "@plant", ProgramBehindTheCheck.SiteCode)
            program.StartUpComponents()

            Dim navigator = program.Form.MdiChildren.Single(Function(f) f.GetType().Name = "frmListManager")
            Dim sites = CType(navigator.Controls.Find("TreeViewManager", True).Single(), TreeView).Nodes(0).Nodes(2).Nodes.Cast(Of TreeNode)()
            Assert.Equal({"Depot|Fitters", "Plant|Testers"}, sites.Select(Function(n) n.Text & "|" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(g) g.Text))).ToArray())
        End Using
    End Sub

End Class

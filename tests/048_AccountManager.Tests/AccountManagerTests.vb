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

    ''' <summary>
    ''' The account signed in through the main program's seat step (with the log-in's site code: "0" on a desktop), the
    ''' server's enterprise added as the component adds it, then the component's system activity: its first account row.
    ''' </summary>
    Private Shared Function ActivityAfterSignIn(program As ProgramBehindTheCheck, mode As Global.belmemex.util.AppMode, site_code As String) As String()
        Dim folder = Path.Combine(Path.GetTempPath(), "mcegold-seat-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Global.belmemex.util.General.WriteUnicodeEncodedXmlFile("<dbc><application><LogonToken>0</LogonToken></application></dbc>", Path.Combine(folder, "mcegold.dbc"))
        Dim signed_in As Boolean
        Call New Global.UI.SeatManagement(program.Pdl).GetSeatConnectionToken(New Global.UI.DBCFile(folder), mode, ProgramBehindTheCheck.SiteCode, program.AgentUuid.ToString, signed_in, site_code, site_code)
        Assert.True(signed_in)
        program.AccountManager.methodInterface("createnewenterprise", Nothing)

        program.AccountManager.methodInterface("showsystemactivity", Nothing)
        Dim activity = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "FormSystemActivities")
        Dim sheet = CObj(Find(Of Control)(activity, "FpSpread")).Sheets(0)
        ' Each account a separator row, then its row: name, log-in mode, tester id, company.
        Return Enumerable.Range(0, 4).Select(Function(c) CStr(sheet.Cells(1, c).Text)).ToArray()
    End Function

    <Fact>
    Public Sub TheSystemActivityListsTheAccountSignedInOnADesktop()
        Using program As New ProgramBehindTheCheck()
            Assert.Equal({"Administrator", "Desktop", "N/A", "Plant Co"}, ActivityAfterSignIn(program, Global.belmemex.util.AppMode.NetworkDesktop, "0"))
        End Using
    End Sub

    <Fact>
    Public Sub TheSystemActivityListsATesterSignedInOnASiteThatIsNoTesterSite()
        Using program As New ProgramBehindTheCheck()
            ' Handheld tester 1001 on the network; the site of its code is kept as a customer site (type 2), not a tester site (type 1).
            Dim tester_site = Global.belmemex.util.General.generateSiteCode(1008, 1001)
            program.Exec("insert into site (site_code, name, user_tag_ident, st_type_code, rstat_type_code, enterprise_id, site_id) values (@site, 'Depot', 'Depot', 2, 1, 1008, 1001)", "@site", tester_site)
            Assert.Equal({"Administrator", "Tester", "", "Plant Co"}, ActivityAfterSignIn(program, Global.belmemex.util.AppMode.HandHeldNetwork, tester_site))
        End Using
    End Sub

    <Fact>
    Public Sub TheSystemActivityListsATesterSignedInOnASiteNotInTheSiteList()
        Using program As New ProgramBehindTheCheck()
            ' Handheld tester 1002 on the network, whose site is not (yet) in the network database.
            Dim tester_site = Global.belmemex.util.General.generateSiteCode(1008, 1002)
            Assert.Equal({"Administrator", "Tester", "", ""}, ActivityAfterSignIn(program, Global.belmemex.util.AppMode.HandHeldNetwork, tester_site))
        End Using
    End Sub

End Class

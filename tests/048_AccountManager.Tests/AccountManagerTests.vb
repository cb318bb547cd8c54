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

End Class

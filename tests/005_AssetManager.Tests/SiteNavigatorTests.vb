' Checks that the main form's Assets menu opens the site navigator and that the navigator shows
' the database's sites. It builds the menus, finds the Site Navigator item and checks which
' component and method the item names. It then clicks the item inside MessageBoxAnswerer.Run and
' reads the opened FormSiteNavigator's tree by reflection.
Imports UI.belmemex.ui

''' <summary>The site navigator, opened from the main program's Assets menu (its interface file), showing the database's sites.</summary>
Public Class SiteNavigatorTests

    <Fact>
    Public Sub TheAssetsMenu_OpensTheSiteNavigator_WithTheSitesOfTheDatabase()
        Using program As New ProgramBehindTheCheck()
            ' Adds a second site to the one the fixture already holds; both must appear in the
            ' tree.
            program.Exec("insert into site (site_code, user_tag_ident, rstat_type_code, last_upd_db_id) values ('000003F000000002', 'Mill', 1, 1)")
            ' The logon site list is reloaded so the navigator sees the newly inserted site.
            program.Form.activeSelection.belmemexLogonSiteList = program.Pdl.getSitesList()
            Dim navigator As Form = Nothing
            Dim tree_sites As New List(Of String)
            Dim tree_icons As Integer

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    Dim item = CType(assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Site Navigator"), Global.UI.BelmemexMenuItem)
                    Assert.Equal("showSiteNavigator", item.method)
                    Assert.Equal("AssetManager", item.componentName)
                    program.Form.Show()
                    item.PerformClick()
                    Application.DoEvents()
                    navigator = Application.OpenForms.Cast(Of Form)().SingleOrDefault(Function(f) f.GetType.Name = "FormSiteNavigator")
                    If navigator IsNot Nothing Then
                        ' TreeViewRS is looked up with both public and non-public flags, so the
                        ' test works whatever its visibility.
                        Dim tree = CType(navigator.GetType.GetProperty("TreeViewRS", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(navigator), TreeView)
                        tree_sites.AddRange(tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                        tree_icons = tree.ImageList.Images.Count
                    End If
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.NotNull(navigator)
            ' The top-level nodes are the two sites, Mill before Plant.
            Assert.Equal({"Mill", "Plant"}, tree_sites)
            ' Its 11 tree icons, those not shipped as the program's default icon (Icons/default.ico): none left out.
            Assert.Equal(11, tree_icons)
        End Using
    End Sub

End Class

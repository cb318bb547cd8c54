Imports belmemex.util

''' <summary>Manage Models, opened from the main program's Assets menu: a stored model chosen in its tree shows its warning settings.</summary>
Public Class ModelManagerTests

    <Fact>
    Public Sub ManageModels_ChosenModel_ShowsItsTypesWarningPoints()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            ' The module activation the licence check gives: the model manager's module enabled.
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            ' A model of the induction motor type, as the add-model window stores it.
            program.Exec("insert into model (model_id, model_db_site, model_db_id, as_type_code, as_db_site, as_db_id, user_tag_ident, rstat_type_code) values (7, @site, 1, 1, 'BELMEMEX', 1, 'Pump 200 hp', 1)", "@site", ProgramBehindTheCheck.SiteCode)
            Dim tree_nodes As New List(Of String)
            Dim points As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.ConstructUIMenus()
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    program.Form.Show()
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Manage Models...").PerformClick()
                    Application.DoEvents()
                    Dim manager = ProgramBehindTheCheck.OpenForm("FormManageModels")
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    For Each type_node As TreeNode In tree.Nodes
                        tree_nodes.Add(type_node.Text)
                        tree_nodes.AddRange(type_node.Nodes.Cast(Of TreeNode)().Select(Function(n) type_node.Text & "/" & n.Text))
                    Next
                    ' The user clicks the type, then the model.
                    tree.SelectedNode = tree.Nodes(0)
                    Application.DoEvents()
                    tree.SelectedNode = tree.Nodes(0).Nodes(0)
                    Application.DoEvents()
                    For Each list In ListViews(CType(ProgramBehindTheCheck.Member(manager, "PanelAATabControl"), Control))
                        points.AddRange(list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal({"Induction Motor", "Induction Motor/Pump 200 hp"}, tree_nodes)
            Assert.Equal({"VoltLtLFundRMSImbal_13", "CurrentFundRMSImbal_47"}, points)
        End Using
    End Sub

    Private Shared Iterator Function ListViews(parent As Control) As IEnumerable(Of ListView)
        For Each child As Control In parent.Controls
            If TypeOf child Is ListView Then Yield CType(child, ListView)
            For Each list In ListViews(child)
                Yield list
            Next
        Next
    End Function

End Class

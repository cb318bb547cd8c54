' Tests the Manage Models window opened from the main program's Assets menu. Each test grants the
' models-create right and adds a Model Manager row to the component access table, then seeds
' models or the user row in the database. The window is then driven inside MessageBoxAnswerer.Run,
' and the tests check tree nodes, list items, text boxes and stored rows. OpenManageModels builds
' the menus and opens the window, AddModelThroughWindow goes through FormAddModel, and ListViews
' walks nested controls to find the point and test lists. Tree selections are each followed by
' DoEvents, so the window's selection handlers finish before anything is read.
Imports belmemex.util

''' <summary>Manage Models, opened from the main program's Assets menu: a stored model chosen in its tree shows its warning settings.</summary>
Public Class ModelManagerTests

    <Fact>
    Public Sub ManageModels_ChosenModel_ShowsItsTypesWarningPoints()
        Using program As New ProgramBehindTheCheck()
            ' The right comes from selection.AgentRights.Rights and is cast to agentRightsEnum,
            ' because GrantRights takes that enum.
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            ' The module activation the licence check gives: the model manager's module enabled.
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            ' Without this row the Assets menu's model item is not offered. The key is the
            ' component enum's number written as text.
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            ' A model of the induction motor type, as the add-model window stores it.
            program.Exec("insert into model (model_id, model_db_site, model_db_id, as_type_code, as_db_site, as_db_id, user_tag_ident, rstat_type_code) values (7, @site, 1, 1, 'BELMEMEX', 1, 'Pump 200 hp', 1)", "@site", ProgramBehindTheCheck.SiteCode)
            ' Both lists are filled inside the run and asserted after it.
            Dim tree_nodes As New List(Of String)
            Dim points As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageModels(program)
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    ' Flattens the tree into entries such as "Induction Motor" and "Induction
                    ' Motor/Pump 200 hp", so one comparison checks both the types and their
                    ' models.
                    For Each type_node As TreeNode In tree.Nodes
                        tree_nodes.Add(type_node.Text)
                        tree_nodes.AddRange(type_node.Nodes.Cast(Of TreeNode)().Select(Function(n) type_node.Text & "/" & n.Text))
                    Next
                    ' The user clicks the type, then the model.
                    Dim motor = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Induction Motor")
                    ' The type is selected first and then its model, with DoEvents after each, as
                    ' a user's two clicks would run both handlers.
                    tree.SelectedNode = motor
                    Application.DoEvents()
                    tree.SelectedNode = motor.Nodes(0)
                    Application.DoEvents()
                    ' Collects the items of every list view under the alarm tab control, in
                    ' control order, so the last two are the last tab's points.
                    For Each list In ListViews(CType(ProgramBehindTheCheck.Member(manager, "PanelAATabControl"), Control))
                        points.AddRange(list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' Filtered to the induction motor entries, so other types may exist. This type must
            ' hold exactly the one seeded model.
            Assert.Equal({"Induction Motor", "Induction Motor/Pump 200 hp"}, tree_nodes.Where(Function(n) n.StartsWith("Induction Motor")))
            ' The EMAX points come after the MCE ones.
            Assert.Equal({"VoltLtLFundRMSImbal_13", "CurrentFundRMSImbal_47"}, points.Skip(points.Count - 2))
        End Using
    End Sub

    ''' <summary>
    ''' Adds a model through the window rather than seeding it, then checks the stored rows and the
    ''' reloaded tree.
    ''' </summary>
    <Fact>
    Public Sub AddModel_FromManageModels_IsStoredAndShownInTree()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            Dim tree_nodes As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageModels(program)
                    ' Horsepower 75 is typed into the add window and must come back below as the
                    ' stored value 75.0.
                    AddModelThroughWindow(manager, "Fan 75 hp", "75")
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    For Each type_node As TreeNode In tree.Nodes
                        tree_nodes.AddRange(type_node.Nodes.Cast(Of TreeNode)().Select(Function(n) type_node.Text & "/" & n.Text))
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' Exactly one active row with the site's code and type code 1, the same type code the
            ' seeded induction motor models use.
            Assert.Equal(1L, CLng(program.Scalar("select count(*) from model where user_tag_ident = @name and model_db_site = @site and as_type_code = 1 and rstat_type_code = 1", "@name", "Fan 75 hp", "@site", ProgramBehindTheCheck.SiteCode)))
            ' The horsepower is stored as a numeric row under the horsepower code, joined to the
            ' model by id and site.
            Assert.Equal(75.0, CDbl(program.Scalar("select d.data_value from model_num_data d join model m on m.model_id = d.model_id and m.model_db_site = d.model_db_site where m.user_tag_ident = @name and d.an_type_code = @code", "@name", "Fan 75 hp", "@code", program.HorsepowerCode)))
            ' Exact equality, so the new model is the only model under any type.
            Assert.Equal({"Induction Motor/Fan 75 hp"}, tree_nodes)
        End Using
    End Sub

    ''' <summary>
    ''' The nameplate summary shows the model's stored numeric data, formatted with its unit.
    ''' </summary>
    <Fact>
    Public Sub ManageModels_ChosenModel_ShowsItsNameplateSummary()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            ' A model of the induction motor type with its horsepower (on the type's nameplate summary), as the add-model window stores them.
            program.Exec("insert into model (model_id, model_db_site, model_db_id, as_type_code, as_db_site, as_db_id, user_tag_ident, rstat_type_code) values (7, @site, 1, 1, 'BELMEMEX', 1, 'Pump 200 hp', 1)", "@site", ProgramBehindTheCheck.SiteCode)
            ' Horsepower 200 is stored under the horsepower code; the window must show it as
            ' "Horsepower=200 HP".
            program.Exec("insert into model_num_data (model_id, model_db_site, model_db_id, an_db_site, an_db_id, an_type_code, eu_db_site, eu_db_id, eu_type_code, data_value, rstat_type_code) values (7, @site, 1, '0000000000000000', 1, @code, '0000000000000000', 0, 243, 200, 1)", "@site", ProgramBehindTheCheck.SiteCode, "@code", program.HorsepowerCode)
            Dim lines As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageModels(program)
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    ' Only the model node is selected here, without selecting its type first.
                    tree.SelectedNode = InductionMotor(tree).Nodes(0)
                    Application.DoEvents()
                    ' The nameplate grid (a spread) of the window's nameplate panel.
                    Dim nameplate As Object = CType(ProgramBehindTheCheck.Member(manager, "panelNP"), Panel).Controls(0).Controls(0)
                    ' Each row of the first sheet is read as a "name=value" pair from its first
                    ' two columns.
                    Dim sheet As Object = nameplate.Sheets(0)
                    For line = 0 To sheet.RowCount - 1
                        lines.Add(sheet.Cells(line, 0).Value & "=" & sheet.Cells(line, 1).Value)
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' Exactly one line, so the summary lists only the stored horsepower.
            Assert.Equal({"Horsepower=200 HP"}, lines)
        End Using
    End Sub

    ''' <summary>
    ''' Saves a model through the window, then reads its warning limits back after choosing it again
    ''' in the tree.
    ''' </summary>
    <Fact>
    Public Sub AddModel_WarningLimits_AreStoredAndShownWhenModelChosenAgain()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            ' The signed-in user, as the database holds him.
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim limits As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageModels(program)
                    ' The model is added with horsepower 75, from which the window sets the limits
                    ' asserted below.
                    AddModelThroughWindow(manager, "Fan 75 hp", "75")
                    ' The user clicks the new model in the reloaded tree...
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    tree.SelectedNode = InductionMotor(tree).Nodes(0)
                    Application.DoEvents()
                    ' ... and its technology's tab, which holds the warning points (the first, VoltLtLFundRMSImbal_13, is chosen).
                    Dim points = ListViews(CType(ProgramBehindTheCheck.Member(manager, "PanelAATabControl"), Control)).Single(Function(l) l.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = "VoltLtLFundRMSImbal_13"))
                    ' The list sits in a tab page inside a tab control; selecting that page makes
                    ' the point list the visible one before the boxes are read.
                    CType(points.Parent.Parent, TabControl).SelectedTab = CType(points.Parent, TabPage)
                    Application.DoEvents()
                    ' Alert above, alert below, alarm above and alarm below, read in that order to
                    ' match the expected array.
                    For Each box_name In {"TextBoxAlertAbove1", "TextBoxAlertBelow2", "TextBoxAlarmAbove5", "TextBoxAlarmBelow6"}
                        limits.Add(CType(ProgramBehindTheCheck.Member(manager, box_name), TextBox).Text)
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' The saved model must link to exactly one stored warning record through its
            ' lc_aa_tmp_id.
            Assert.Equal(1L, CLng(program.Scalar("select count(*) from model m join aa_user_global g on g.user_g_aa_id = m.lc_aa_tmp_id where m.user_tag_ident = @name", "@name", "Fan 75 hp")))
            ' Alert above and alarm above as the model was saved with them; no alert or alarm below.
            Assert.Equal({"2", "", "3", ""}, limits)
        End Using
    End Sub

    ''' <summary>
    ''' Saves a model through the window, then checks the stored test locations and how the Test
    ''' Setup tab reads them back.
    ''' </summary>
    <Fact>
    Public Sub AddModel_TestSetup_IsStoredAndReadWhenModelChosenAgain()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            ' The signed-in user, as in the warning limits test (the window's selection lists need him).
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim seen As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageModels(program)
                    AddModelThroughWindow(manager, "Fan 75 hp", "75")
                    ' The user clicks the type and then the new model in the reloaded tree, then the Test Setup tab.
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    ' Unlike the warning limits test, the type node is selected before the model,
                    ' with DoEvents after each.
                    tree.SelectedNode = InductionMotor(tree)
                    Application.DoEvents()
                    tree.SelectedNode = InductionMotor(tree).Nodes(0)
                    Application.DoEvents()
                    ' Switches to the Test Setup tab before its lists are read.
                    CType(ProgramBehindTheCheck.Member(manager, "TabControl2"), TabControl).SelectedTab = CType(ProgramBehindTheCheck.Member(manager, "tpTS"), TabPage)
                    Application.DoEvents()
                    ' The first visible list view is taken, because the tab control holds one list
                    ' per tab and only the shown one counts.
                    Dim tests = ListViews(CType(ProgramBehindTheCheck.Member(manager, "PanelTSTabControl"), Control)).First(Function(l) l.Visible)
                    ' Selected items get a trailing "*", so the assertion checks both the order
                    ' and which test is chosen.
                    seen.AddRange(tests.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & If(i.Selected, "*", "")))
                    ' The location combo's text goes last, after the test names.
                    seen.Add(CType(ProgramBehindTheCheck.Member(manager, "testLocationCB"), ComboBox).Text)
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' The test locations the window gave the model (one a test and section of its type), stored under the model's test setup record.
            Assert.Equal(CLng(program.Scalar("select count(*) from ref_belmemex_sect_test_type where belmemex_as_type_id = 1")),
                         CLng(program.Scalar("select count(*) from ts_user_test_location l join model m on m.lc_ts_tmp_id = l.user_g_ts_id where m.user_tag_ident = @name", "@name", "Fan 75 hp")))
            ' Read back when the model is chosen: the MCE tests of the type (AC Standard, Polarization Index, RIC, Step Voltage, ...),
            ' the first chosen, and the test location stored for it among its type's items.
            Dim mce_tests = CStr(program.Scalar("select group_concat(test_name, '|') from (select t.test_name from ref_belmemex_sect_test_type s join ref_belmemex_test_type t on t.test_type_id = s.test_type_id where s.belmemex_as_type_id = 1 and s.belmemex_tech_class_id = 1 order by s.test_ordering_seq)")).Split("|"c)
            ' The expected names come from the reference tables in test_ordering_seq order, and
            ' the first one must be AC Standard.
            Assert.Equal("AC Standard", mce_tests(0))
            ' Every MCE test of the type, the first starred as selected, followed by the stored
            ' test location.
            Assert.Equal(mce_tests.Select(Function(t, i) If(i = 0, t & "*", t)).Concat({"Motor Control Center"}), seen)
        End Using
    End Sub

    ''' <summary>
    ''' The chosen warning point Ctrl-clicked off, then Ctrl released: the list has nothing selected and the limits shown
    ''' stay (reading the selection's first item threw out of the key handler).
    ''' </summary>
    <Fact>
    Public Sub ManageModels_PointDeselectedWithCtrlClick_KeyReleased_KeepsTheLimitsShown()
        ' Covers a Ctrl-click that deselects the chosen point, followed by releasing Ctrl, on a
        ' model saved with limits.
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            program.Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', @site, 0, 1, @site, 1)", "@agent", program.AgentUuid, "@site", ProgramBehindTheCheck.SiteCode)
            Dim limits As New List(Of String)

            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = OpenManageModels(program)
                    AddModelThroughWindow(manager, "Fan 75 hp", "75")
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    tree.SelectedNode = InductionMotor(tree).Nodes(0)
                    Application.DoEvents()
                    Dim points = ListViews(CType(ProgramBehindTheCheck.Member(manager, "PanelAATabControl"), Control)).Single(Function(l) l.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = "VoltLtLFundRMSImbal_13"))
                    CType(points.Parent.Parent, TabControl).SelectedTab = CType(points.Parent, TabPage)
                    Application.DoEvents()
                    ' Every selected item is deselected in code, with no mouse event, which leaves
                    ' the list's selection empty.
                    points.SelectedItems.Cast(Of ListViewItem)().ToList().ForEach(Sub(i) i.Selected = False)
                    ' The key-up handler is raised directly with ControlKey and runs while nothing
                    ' is selected.
                    ProgramBehindTheCheck.RaiseOn(points, "OnKeyUp", New KeyEventArgs(Keys.ControlKey))
                    For Each box_name In {"TextBoxAlertAbove1", "TextBoxAlarmAbove5"}
                        limits.Add(CType(ProgramBehindTheCheck.Member(manager, box_name), TextBox).Text)
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            ' The limits shown for the point chosen before stay in the boxes.
            Assert.Equal({"2", "3"}, limits)
        End Using
    End Sub

    ''' <summary>The induction motor's node of the tree (the types are its top nodes).</summary>
    Private Shared Function InductionMotor(tree As TreeView) As TreeNode
        ' Single throws unless exactly one top node is named Induction Motor.
        Return tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Induction Motor")
    End Function

    ''' <summary>The window's Add Model button: the user picks class Motor and type Induction Motor, names the model, types its horsepower and clicks OK.</summary>
    Friend Shared Sub AddModelThroughWindow(manager As Form, name As String, horsepower As String)
        Dim toolbar = CType(ProgramBehindTheCheck.Member(manager, "ToolBar1"), ToolBar)
        ' The toolbar click is raised through OnButtonClick with the addModelTBB button, as a real
        ' click would send it.
        ProgramBehindTheCheck.RaiseOn(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons("addModelTBB")))
        Application.DoEvents()
        Dim add_model = ProgramBehindTheCheck.OpenForm("FormAddModel")
        Dim classes = CType(ProgramBehindTheCheck.Member(add_model, "cboModelClass"), ComboBox)
        ' DoEvents after the class is picked lets the type list fill before it is searched for
        ' Induction Motor.
        classes.SelectedIndex = classes.Items.Cast(Of ComboBox)().ToList().FindIndex(Function(c) c.Text = "Motor")
        Application.DoEvents()
        Dim types = CType(ProgramBehindTheCheck.Member(add_model, "cboModelType"), ComboBox)
        types.SelectedIndex = types.Items.Cast(Of ComboBox)().ToList().FindIndex(Function(c) c.Text = "Induction Motor")
        Application.DoEvents()
        ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(add_model, "user_tag_ident"), name)
        ' The nameplate's horsepower (component 2 sets the model's warning limits from it).
        ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(add_model, "data_value"), horsepower)
        ' OK saves the model; the tests rely on the tree being reloaded after this returns.
        ProgramBehindTheCheck.Click(add_model, "btnOk")
    End Sub

    ''' <summary>Manage Models as the Assets menu opens it.</summary>
    Friend Shared Function OpenManageModels(program As ProgramBehindTheCheck) As Form
        ' The menus are built before the Assets menu is looked up, and the main form is shown
        ' before the item is clicked.
        program.Form.ConstructUIMenus()
        Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
        program.Form.Show()
        assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Manage Models...").PerformClick()
        Application.DoEvents()
        ' The opened window is found by its form name, for the callers to drive.
        Return ProgramBehindTheCheck.OpenForm("FormManageModels")
    End Function

    ''' <summary>
    ''' Depth-first walk over every child control: it yields each list view and also searches inside
    ''' it, so nested lists are found as well.
    ''' </summary>
    Private Shared Iterator Function ListViews(parent As Control) As IEnumerable(Of ListView)
        For Each child As Control In parent.Controls
            If TypeOf child Is ListView Then Yield CType(child, ListView)
            For Each list In ListViews(child)
                Yield list
            Next
        Next
    End Function

End Class

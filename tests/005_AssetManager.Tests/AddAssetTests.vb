Imports belmemex.util

''' <summary>Assets added through the site navigator's add-asset window, with their nameplate, saved through the data layer.</summary>
Public Class AddAssetTests

    ''' <summary>The add window's box of a nameplate field of the asset type (its boxes are named by the field's type code).</summary>
    Private Shared Function NameplateBox(window As Form, type_code As String) As TextBox
        Return window.Controls.Find(type_code, True).OfType(Of TextBox)().Single()
    End Function

    ''' <summary>
    ''' In the navigator at the site, the folder clicked and its menu's Add Asset: an induction motor of the name with 250 hp in
    ''' the add window, saved with OK. Returns the navigator.
    ''' </summary>
    Private Shared Function AddMotorThroughWindow(program As ProgramBehindTheCheck, folder As String, name As String) As Form
        Dim navigator = program.OpenNavigatorAtSite()
        ProgramBehindTheCheck.ClickFolder(navigator, folder)
        ProgramBehindTheCheck.FolderMenu(navigator, folder, "Add Asset")
        Dim window = ProgramBehindTheCheck.OpenForm("FormAddAsset")
        ProgramBehindTheCheck.ChooseInductionMotor(window)
        ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(window, "user_tag_ident"), name)
        ProgramBehindTheCheck.TypeInto(NameplateBox(window, program.HorsepowerCode), "250")
        ' Speed (123, no decimals: shown "1,770") typed, Enter and left, then left again; efficiency (118) 0.93.
        ProgramBehindTheCheck.TypeInto(NameplateBox(window, "123"), "1770")
        GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(NameplateBox(window, "123"), {EventArgs.Empty})
        ProgramBehindTheCheck.TypeInto(NameplateBox(window, "118"), "0.93")
        ProgramBehindTheCheck.Click(window, "btnOk")
        Return navigator
    End Function

    ''' <summary>In the Add Asset From Model window: the induction motor picked by its name in the types' list (sorted by name), then its first model.</summary>
    Private Shared Sub ChooseInductionMotorsModel(window As Form)
        Dim types = CType(ProgramBehindTheCheck.Member(window, "ComboBoxAssetType"), ComboBox)
        types.SelectedIndex = types.Items.Cast(Of Object)().ToList().FindIndex(Function(t) t.ToString = "Induction Motor")
        Application.DoEvents()
        CType(ProgramBehindTheCheck.Member(window, "ComboBoxModel"), ComboBox).SelectedIndex = 0
    End Sub

    <Fact>
    Public Sub AddAsset_FromTheFoldersMenu_WithItsHorsepower_IsSavedOnThatFolder()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset)
            Dim folder = program.NewFolder("Line 9")
            Dim location As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = AddMotorThroughWindow(program, "Line 9", "Motor 7")
                    location = CType(ProgramBehindTheCheck.Member(navigator, "TextLocationBar"), TextBox).Text
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            ' The folder reloaded with its new asset keeps its path in the location bar.
            Assert.Equal("Plant\Line 9", location)
            Dim asset_uuid = program.Scalar("select UUID from asset where user_tag_ident = 'Motor 7'")
            Assert.NotNull(asset_uuid)
            Assert.Equal(folder, program.Scalar("select segment_uuid from asset_on_segment where asset_UUID = @uuid", "@uuid", asset_uuid).ToString, StringComparer.OrdinalIgnoreCase)
            Assert.Equal(250.0, CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = @code", "@uuid", asset_uuid, "@code", program.HorsepowerCode)))
            ' Speed read back from its box's "1,770" in the selected culture (en-US) stays 1770 (was 1.77).
            Assert.Equal("1770|0.93", String.Join("|", {123, 118}.Select(Function(c) CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = @code", "@uuid", asset_uuid, "@code", c)))))
            ' Its measurement locations, those its tests save their values under (the power test's line-to-line voltage, 87, among them).
            Assert.Equal(1, CInt(program.Scalar("select count(*) from meas_location where asset_UUID = @uuid and lc_belmemex_mloc_id = 87", "@uuid", asset_uuid)))
        End Using
    End Sub

    ''' <summary>
    ''' A motor added through the window takes its type's global test set-up (ts_belmemex_global_num_data) as its own, so the
    ''' test selection's EMAX power panel opens filled (its boxes were empty: the schema held no global values).
    ''' </summary>
    <Fact>
    Public Sub AddAsset_TakesItsTypesTestSetup_ThePowerTestPanelOpensFilled()
        Using program As New ProgramBehindTheCheck()
            program.Form.activeSelection.AppSecurity = program.Form.Licensing.LicenseDataset
            program.Form.activeSelection.isPractice = 1
            ' What the check gives for a P-series EMAX (its component not modular).
            program.Form.activeSelection.TechComponent = New DataSet
            program.Form.activeSelection.TechComponent.Tables.Add("emax").Columns.Add("Modular", GetType(Integer))
            program.Form.activeSelection.TechComponent.Tables("emax").Rows.Add(0)
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset, CType(1, agentRightsEnum))
            program.NewFolder("Line 12")
            Dim filled As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    AddMotorThroughWindow(program, "Line 12", "Motor 12")
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {
                        .AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = program.Scalar("select UUID from asset where user_tag_ident = 'Motor 12'").ToString})
                    program.Form.executeMethod("testSelection", "AssetManager")
                End Sub, Function(caption, text) DialogResult.OK,
                Sub(selection)
                    If selection.GetType.Name <> "FormTestSelection" Then Return
                    Dim tabs = CType(ProgramBehindTheCheck.Member(selection, "TabTechClass"), TabControl)
                    tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().Single(Function(t) t.Text = "EMAX")
                    Dim tests = CType(ProgramBehindTheCheck.Member(selection, "ListTestType"), ListBox)
                    tests.SelectedIndex = tests.Items.Cast(Of Object)().ToList().FindIndex(Function(t) CStr(t.Text).Trim = "Power")
                    Dim panel = CType(ProgramBehindTheCheck.Member(selection, "PanelForms"), Panel)
                    filled = String.Join("|", {"txtCurrentTrans", "txtPotentialTrans"}.Select(Function(n) panel.Controls.Find(n, True)(0).Text))
                    selection.Close()
                End Sub)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal("1|1", filled)
        End Using
    End Sub

    <Fact>
    Public Sub CopyAsset_FromTheAssetListsMenu_IsSavedOnTheSameFolderWithTheCopiedHorsepower()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset)
            Dim folder = program.NewFolder("Line 10")
            Dim source_uuid = NewAssetThroughPdl(program.Pdl, "Pump 8", ProgramBehindTheCheck.SiteCode, folder, 0, setup:=True)
            program.Exec("update asset_num_data set data_value = 75 where asset_UUID = @uuid and an_type_code = @code", "@uuid", source_uuid, "@code", program.HorsepowerCode)
            ' Its EMAX Auto current transformer (set-up item 3).
            program.Exec("update ts_asset_num_data set data_value = 200 where asset_UUID = @uuid and ts_id = 3", "@uuid", source_uuid)
            Dim shown_value As String = Nothing, plate As String = Nothing, setup As String = Nothing
            Dim previews As Integer
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 10")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Pump 8", "Copy Asset")
                    ' The navigator's preview shows the chosen asset's nameplate (the grid took no transparent background).
                    previews = CType(ProgramBehindTheCheck.Member(navigator, "pnlNameplate"), Panel).Controls.Count
                    Dim sheet As Object = CType(CType(ProgramBehindTheCheck.Member(navigator, "pnlNameplate"), Panel).Controls(0).Controls(0), Object).ActiveSheet
                    If sheet.RowCount > 0 Then plate = CStr(sheet.Cells(0, 0).Text) & "=" & CStr(sheet.Cells(0, 1).Text)
                    ' Its test set-up: the items of its auto tests (EMAX Auto, MCE Auto) with their values, a list's by its caption.
                    Dim setup_sheet As Object = CType(CType(ProgramBehindTheCheck.Member(navigator, "pnlTestSetup"), Panel).Controls(0), Object).ActiveSheet
                    setup = String.Join("|", Enumerable.Range(0, CInt(setup_sheet.RowCount)).Select(Function(r) CStr(setup_sheet.Cells(r, 0).Text) & "=" & CStr(setup_sheet.Cells(r, 1).Text)))
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddAsset")
                    shown_value = NameplateBox(window, program.HorsepowerCode).Text
                    ProgramBehindTheCheck.Click(window, "btnOk")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal("75", shown_value)
            Assert.Equal(1, previews)
            Assert.Equal("Horsepower=75 HP", plate)
            Assert.Equal("Carrier Frequency=60|Current Transformer=200|Potential Transformer=1|Phase Configuration=Phase to Ground|Phase Rotation=Clockwise|Phase Angle=120 Degrees|Missing Currents=None|Voltage=500|Ambient Temperature=40 Degrees C|Charge Time=300", setup)
            Dim copy_uuid = program.Scalar("select UUID from asset where user_tag_ident = 'Copy of Pump 8'")
            Assert.NotNull(copy_uuid)
            Assert.Equal(folder, program.Scalar("select segment_uuid from asset_on_segment where asset_UUID = @uuid", "@uuid", copy_uuid).ToString, StringComparer.OrdinalIgnoreCase)
            Assert.Equal(75.0, CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = @code", "@uuid", copy_uuid, "@code", program.HorsepowerCode)))
        End Using
    End Sub

    ''' <summary>
    ''' An asset added from a model gets its EMAX probe rows as the Add Asset window's asset does, so that its test set-up
    ''' (component ProcessLayer's, which the Web API serves) answers with its probe (it threw: no row at position 0).
    ''' </summary>
    <Fact>
    Public Sub AddAssetFromModel_GetsItsProbes_AndItsTestSetupAnswers()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset)
            program.NewFolder("Line 11")
            program.Exec("insert into model (model_id, model_db_site, model_db_id, as_type_code, as_db_site, as_db_id, user_tag_ident, rstat_type_code) values (8, @site, 1, 1, 'BELMEMEX', 1, 'Fan 50 hp', 1)", "@site", ProgramBehindTheCheck.SiteCode)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 11")
                    ProgramBehindTheCheck.FolderMenu(navigator, "Line 11", "Add Asset From Model")
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddAssetFromModel")
                    ChooseInductionMotorsModel(window)
                    ProgramBehindTheCheck.TypeInto(CType(ProgramBehindTheCheck.Member(window, "TextBoxTemplateName"), TextBox), "Fan 12")
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("Asset Created|Asset created successfully!", String.Join(" / ", shown))
            Dim asset_uuid = CStr(program.Scalar("select cast(UUID as varchar(40)) from asset where user_tag_ident = 'Fan 12'"))
            Dim setup As Object = program.Form.getComponentRef("ProcessLayer").TestSetup.getAssetTSSSummary(ProgramBehindTheCheck.SiteCode, asset_uuid)
            Assert.Equal(1, CInt(setup.Message.Success))
            Dim probe As Object = Assert.Single(CType(setup.TSProbes, IEnumerable).Cast(Of Object)())
            Assert.Equal("16|1", CStr(probe.TSTestType.TestTypeID) & "|" & CStr(probe.TSAssetSectionType.AssetSectionID))
        End Using
    End Sub

    ''' <summary>
    ''' Add Asset From Model from the Assets menu, a folder chosen in the navigator: the new asset goes into that folder (was
    ''' refused with "You must first select an asset!") with its model's nameplate, test setup and warning limits (Edit Asset
    ''' opens on them), and Manage Models, its model chosen, lists it on its Assets tab.
    ''' </summary>
    <Fact>
    Public Sub AddAssetFromModel_FromTheAssetsMenuOnAFolder_IsSavedThereAndListedUnderItsModel()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset, CType(selection.AgentRights.Rights.MODELS_CREATE, agentRightsEnum))
            Dim modules = CType(ProgramFixture.GetField(ProgramFixture.GetField(program.Form, "_makComponent"), "_componentAccessDS"), DataSet)
            modules.Tables("component").Rows.Add(CStr(CInt(navComponents.lvModelManagerAM)), "Model Manager", 1)
            Dim folder = program.NewFolder("Line 11")
            Dim listed As String() = Nothing
            Dim location As String = Nothing
            Dim nameplate_hp As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim manager = ModelManagerTests.OpenManageModels(program)
                    ModelManagerTests.AddModelThroughWindow(manager, "Fan 75 hp", "75")
                    manager.Close()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 11")
                    Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Add Asset From Model...").PerformClick()
                    Application.DoEvents()
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddAssetFromModel")
                    ChooseInductionMotorsModel(window)
                    CType(ProgramBehindTheCheck.Member(window, "TextBoxTemplateName"), TextBox).Text = "Fan 11"
                    location = CType(ProgramBehindTheCheck.Member(window, "AssetLocationTextbox"), TextBox).Text
                    ProgramBehindTheCheck.Click(window, "ButtonOk")
                    ' Edit Asset on the new asset opens its nameplate with the model's horsepower.
                    ProgramBehindTheCheck.AssetMenu(navigator, "Fan 11", "Edit Asset")
                    nameplate_hp = ProgramBehindTheCheck.OpenForm("FormNamePlateChild")?.Controls.Find(program.HorsepowerCode, True).Single().Text
                    assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Manage Models...").PerformClick()
                    Application.DoEvents()
                    manager = ProgramBehindTheCheck.OpenForm("FormManageModels")
                    Dim tree = CType(ProgramBehindTheCheck.Member(manager, "TreeViewLeft"), TreeView)
                    tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Induction Motor").Nodes(0)
                    Application.DoEvents()
                    listed = CType(ProgramBehindTheCheck.Member(manager, "lvAssetList"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal({"Asset Created|Asset created successfully!"}, shown)
            ' The window's location: the folder's path from the top folder down (was "Virtual Segment\Line 11\Line 11").
            Assert.Equal("Line 11", location)
            Dim asset_uuid = program.Scalar("select UUID from asset where user_tag_ident = 'Fan 11'")
            Assert.Equal(folder, program.Scalar("select segment_uuid from asset_on_segment where asset_UUID = @uuid", "@uuid", asset_uuid).ToString, StringComparer.OrdinalIgnoreCase)
            ' Manage Models loads the model's tabs through to its asset list (it stopped at the first, empty, technology's warning tab).
            Assert.Equal({"Fan 11"}, listed)
            ' The asset has the model's nameplate, test setup and warning limits (it had none of them, and Edit Asset opened nothing).
            Assert.Equal("75", nameplate_hp)
            Assert.Equal(75.0, CDbl(program.Scalar("select data_value from asset_num_data where asset_UUID = @uuid and an_type_code = @code", "@uuid", asset_uuid, "@code", program.HorsepowerCode)))
            For Each pair In {"ts_asset_num_data|ts_user_global_num_data", "ts_test_location|ts_user_test_location"}
                Dim tables = pair.Split("|"c)
                Assert.Equal(CLng(program.Scalar("select count(*) from " & tables(1) & " u join model m on m.lc_ts_tmp_id = u.user_g_ts_id")), CLng(program.Scalar("select count(*) from " & tables(0) & " where asset_UUID = @uuid", "@uuid", asset_uuid)))
            Next
            Assert.Equal(CType(program.Scalar("select g.data_value from aa_user_global g join model m on m.lc_aa_tmp_id = g.user_g_aa_id"), Byte()), CType(program.Scalar("select data_value from aa_asset where asset_UUID = @uuid", "@uuid", asset_uuid), Byte()))
        End Using
    End Sub

    ''' <summary>
    ''' Add Asset asked of the component with a name (as the simplified search's Create Asset asks it, with the name searched
    ''' for that no asset has): the add-asset window opens with that name in its name box once a type is chosen.
    ''' </summary>
    <Fact>
    Public Sub AddAsset_AskedWithAName_OpensTheAddWindowWithThatName()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CreateAsset)
            Dim name As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.Show()
                    program.AssetManager.methodInterface("addAsset", "Pump 3")
                    Application.DoEvents()
                    ' The user picks the asset's class and type: its boxes come up.
                    Dim window = ProgramBehindTheCheck.OpenForm("FormAddAsset")
                    ProgramBehindTheCheck.ChooseInductionMotor(window)
                    name = ProgramBehindTheCheck.FieldBox(window, "user_tag_ident").Text
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal("Pump 3", name)
        End Using
    End Sub

End Class

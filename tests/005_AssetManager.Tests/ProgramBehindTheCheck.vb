Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main program as it stands once its licence check has passed, with its data layer logged in to a
''' database of the SQL Server stand-in (the schema of 010_pjtConvert/db/MCEGold.sql). The main window is
''' built without its constructor (which runs the check and ends without a licence), then the program's own
''' steps follow: its registry file loads the components (AssetManager among them, by reflection), the
''' licence and modules the check would have given are built here, and the data layer gets the connection
''' token the login would hand it.
''' </summary>
Public NotInheritable Class ProgramBehindTheCheck
    Inherits ProgramFixture

    Public Const DatabaseName As String = "assetmanager_tests"
    Public Const SiteCode As String = "000003F000000001"
    ''' <summary>The site's virtual segment, the root its folders hang from.</summary>
    Public ReadOnly SiteRoot As String = Guid.NewGuid.ToString.ToUpper
    Public ReadOnly AgentUuid As Guid = Guid.NewGuid

    Public Sub New()
        MyBase.New()
        _server.CreateDatabaseWithSchema(DatabaseName)
        Exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", "@site", SiteCode)
        Exec("insert into segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) values (@uuid, 'BELMEMEX', 1, 1, 'Plant', 'Plant', 1, 1)", "@uuid", SiteRoot)
        Exec("insert into segment_on_site (site_code, segment_UUID, rstat_type_code) values (@site, @uuid, 1)", "@site", SiteCode, "@uuid", SiteRoot)

        ' The program's steps before and after the check (BehindTheCheck, linked from the main program's tests).
        LoadComponents(Form, verify_paths:=False)
        SetField(Form, "_openformdata", New OpenFormData(Form))
        ' What the licence check gives: network desktop allowed and every module activated.
        PassCheck(Form, Global.belmemex.util.AppMode.NetworkDesktop)

        ' What the login gives: the agent and the data layer's connection to the database.
        Form.activeSelection.agent.agent_uuid = AgentUuid.ToString
        Form.activeSelection.agent.agent_org_site = SiteCode
        Form.activeSelection.site.site_code = SiteCode
        ' The database version the login reads from the version file (setup.isn) of the installation.
        Form.activeSelection.DBVersion = Global.UI.LocalDB.GetDBVersionFromISNFile("", Path.Combine(ProgramFolder, "..", "utility", "setup.isn"), False)
        Pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(_server, DatabaseName))
        ' The sites the agent logged in to (the login's logon site list).
        Form.activeSelection.belmemexLogonSiteList = Pdl.getSitesList()
    End Sub

    Public ReadOnly Property AssetManager As Object
        Get
            Return Form.getComponentRef("AssetManager")
        End Get
    End Property

    ''' <summary>A new asset on a folder of the site, made through the data layer as the add-asset window makes it (asset template, asset and its place on the folder).</summary>
    Public Function NewAsset(name As String, segment_uuid As String) As String
        ' The manufacturer the window's list selects (its first, "Unknown").
        Return NewAssetThroughPdl(Pdl, name, SiteCode, segment_uuid, 0)
    End Function

    ''' <summary>The site navigator as the Assets menu opens it, the user right-clicking the site in its site tree (the site becomes the selection).</summary>
    Public Function OpenNavigatorAtSite() As Form
        Form.Show()
        AssetManager.methodInterface("showSiteNavigator")
        Application.DoEvents()
        Dim navigator = OpenForm("FormSiteNavigator")
        Dim sites = CType(Member(navigator, "TreeViewRS"), TreeView)
        Dim site = sites.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Plant")
        sites.SelectedNode = site
        RaiseOn(sites, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(site, MouseButtons.Right, 1, 0, 0))
        Application.DoEvents()
        Return navigator
    End Function

    Public Shared Sub RaiseOn(target As Control, on_method As String, args As EventArgs)
        target.GetType.GetMethod(on_method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, {args})
    End Sub

    Public Shared Sub ClickMenu(window As Form, item_name As String)
        CType(Member(window, item_name), MenuItem).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Chooses a folder as the component's own selection update does, without the navigator open.</summary>
    Public Sub SelectFolder(segment_uuid As String)
        Form.Show()
        Dim asset_interface = GetField(AssetManager, "_assetInterface")
        asset_interface.GetType.GetMethod("updateSegmentActiveSelections", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(asset_interface, {SiteCode, segment_uuid})
    End Sub

    ''' <summary>Clicks a folder in the navigator's folder tree (filled by component "ProcessLayer"): it becomes the selection and the list shows its assets.</summary>
    Public Shared Sub ClickFolder(navigator As Form, name As String)
        Dim tree = CType(Member(navigator, "TreeViewSegment"), TreeView)
        tree.SelectedNode = FindNode(tree.Nodes, name)
        Application.DoEvents()
    End Sub

    ''' <summary>Right-clicks a folder in the navigator's folder tree (it becomes the selection) and clicks an item of the menu that opens.</summary>
    Public Shared Sub FolderMenu(navigator As Form, name As String, item_text As String)
        Dim tree = CType(Member(navigator, "TreeViewSegment"), TreeView)
        Dim node = FindNode(tree.Nodes, name)
        RaiseOn(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0))
        Application.DoEvents()
        ClickContextItem(navigator, item_text)
    End Sub

    Private Shared Sub ClickContextItem(navigator As Form, item_text As String)
        Dim menu = CType(Member(navigator, "ContextMenu1"), ContextMenu)
        menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = item_text).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function FindNode(nodes As TreeNodeCollection, name As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = name Then Return node
            Dim found = FindNode(node.Nodes, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Right-clicks an asset's row in the navigator's list (it becomes the selection) and clicks an item of the menu that opens.</summary>
    Public Shared Sub AssetMenu(navigator As Form, asset_name As String, item_text As String)
        Dim spread As Control = CType(Member(navigator, "fpsSegmentsAndAssets"), Control)
        Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
        For row = 0 To sheet.RowCount - 1
            For column = 0 To sheet.ColumnCount - 1
                If sheet.Cells(row, column).Text <> asset_name Then Continue For
                Dim cell = CType(Invoke(spread, "CellRect", row, column), Drawing.Rectangle)
                RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0))
                ClickContextItem(navigator, item_text)
                Return
            Next
        Next
        Throw New InvalidOperationException("No row of the list shows " & asset_name)
    End Sub

    ''' <summary>A folder under the site's root, with the rows the add-folder window saves (segment of the folder type, its place under the root, its site).</summary>
    Public Function NewFolder(name As String) As String
        Dim uuid = Guid.NewGuid.ToString.ToUpper
        Exec("insert into segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) values (@uuid, '000003F0066FD34F', 0, 1, @name, @name, 1, 0)", "@uuid", uuid, "@name", name)
        Exec("insert into segment_on_site (site_code, segment_UUID, rstat_type_code) values (@site, @uuid, 1)", "@site", SiteCode, "@uuid", uuid)
        Exec("insert into segment_child (segment_uuid, child_segment_uuid, rstat_type_code, ordering_seq) values (@root, @uuid, 1, 1)", "@root", SiteRoot, "@uuid", uuid)
        Return uuid
    End Function

    Public Shared Function OpenForm(type_name As String) As Form
        Return Application.OpenForms.Cast(Of Form)().SingleOrDefault(Function(f) f.GetType.Name = type_name)
    End Function

    ''' <summary>The nameplate box of a window bound to a field (the boxes carry the field in their tag).</summary>
    Public Shared Function FieldBox(window As Control, field As String) As TextBox
        For Each c As Control In window.Controls
            If TypeOf c Is TextBox AndAlso c.Tag IsNot Nothing AndAlso HasField(c.Tag, field) Then Return CType(c, TextBox)
            Dim found = FieldBox(c, field)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Function HasField(tag As Object, field As String) As Boolean
        Dim f = tag.GetType.GetField("field")
        If f Is Nothing Then Return False
        Return String.Equals(CStr(f.GetValue(tag)), field, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Types a value into a box and presses Enter, as the user does.</summary>
    ''' <summary>The type code of the horsepower field of the induction motor's nameplate (the schema's 'Horsepower'), by which the add-asset window names its box and the value is stored.</summary>
    Public ReadOnly Property HorsepowerCode As String
        Get
            Return CStr(Scalar("select anc_type_code from ref_belmemex_as_nc_type where belmemex_point_name = 'Horsepower'"))
        End Get
    End Property

    ''' <summary>The user picks class Motor and type Induction Motor in an add-asset window.</summary>
    Public Shared Sub ChooseInductionMotor(window As Form)
        ChooseInCombo(window, "cboAssetClass", "Motor")
        ChooseInCombo(window, "cboAssetType", "Induction Motor")
    End Sub

    ''' <summary>The user picks an item of a window's combo box by its text.</summary>
    Public Shared Sub ChooseInCombo(window As Form, combo_name As String, text As String)
        Dim combo = CType(Member(window, combo_name), ComboBox)
        combo.SelectedIndex = combo.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(i.Text) = text)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The user clicks the technology tab of a warning settings window that lists the point (its first point is then shown:
    ''' the induction motor's MCE points come on the first tab, before the EMAX ones).
    ''' </summary>
    Public Shared Sub ShowTabOfPoint(window As Control, point As String)
        Dim list = AllListViews(window).First(Function(l) l.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = point))
        Dim page = CType(list.Parent, TabPage)
        CType(page.Parent, TabControl).SelectedTab = page
        Application.DoEvents()
    End Sub

    Public Shared Iterator Function AllListViews(parent As Control) As IEnumerable(Of ListView)
        For Each child As Control In parent.Controls
            If TypeOf child Is ListView Then Yield CType(child, ListView)
            For Each list In AllListViews(child)
                Yield list
            Next
        Next
    End Function

    Public Shared Sub TypeInto(box As TextBox, text As String)
        box.Text = text
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
        GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {EventArgs.Empty})
    End Sub

    Public Shared Sub Click(window As Form, button_name As String)
        CType(Member(window, button_name), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The asset's measurement location of a result (belmemex_mloc_id), which the asset got when it was made.</summary>
    Public Function Location(asset_uuid As String, mloc_id As Integer) As Guid
        Return CType(Scalar("select UUID from meas_location where asset_UUID = @asset and lc_belmemex_mloc_id = @mloc", "@asset", New Guid(asset_uuid), "@mloc", mloc_id), Guid)
    End Function

    Public Function Scalar(sql As String, ParamArray name_values() As Object) As Object
        Return StandInScalar(_server, DatabaseName, sql, name_values)
    End Function

    Public Sub Exec(sql As String, ParamArray name_values() As Object)
        Scalar(sql, name_values)
    End Sub

    Public Overrides Sub Dispose()
        ' The windows this test opened close, as the user closes them (the component's form slots clear on closing).
        CloseLeftWindows()
        For Each window In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            window.Close()
            window.Dispose()
        Next
        ' The component took the static selection event when the program created it. The program's process ends with it,
        ' the test host does not: a later test's event would reach this closed program and its stopped database (where
        ' ProcessLayer's site layout asks again without end).
        GetType(ZenroLin.Events.AssetSelectionEvents).GetField("Changed", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        ' So are its window slots: a window the test's UI thread left open would take the next test's selection.
        For Each slot In AssetManager.GetType.Assembly.GetType("AssetManager.belmemex.assetmanager.clsFormRef").GetFields(BindingFlags.Static Or BindingFlags.Public)
            slot.SetValue(Nothing, Nothing)
        Next
        MyBase.Dispose()
    End Sub
End Class

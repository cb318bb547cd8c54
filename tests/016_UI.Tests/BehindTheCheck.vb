Imports System.Data.SqlClient
Imports System.Reflection
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main window as it stands once its licence check has passed. The program's constructor runs
''' the check (MCEGold.dss, Req\MCEGold.cdf) and ends without them, so the window is built here
''' without it: the form itself and its designer parts, the program folder install/UI/, then what the check
''' would have given (a licence and module activation built in the test). The steps that follow the
''' check are the program's own, called as its constructor calls them. One copy, linked into the test
''' projects whose fixtures start the main program behind the check.
''' </summary>
Friend Module BehindTheCheck

    Friend ReadOnly ProgramFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install", "UI"))

    ''' <summary>start_mode: the mode the command line gives (-am: UIMode.AccountManager).</summary>
    Friend Function NewMainForm(Optional start_mode As UIMode = UIMode.MCEGold) As MainForm
        Dim form = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MainForm)), MainForm)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(form, Nothing)
        form.activeSelection = New Global.belmemex.util.selection.ActiveSelection
        Invoke(form, "InitializeComponent")
        SetField(form, "_uiAssemblyLocation", ProgramFolder)
        SetField(form, "_timeZone", New Global.belmemex.util.selection.TimeZone)
        SetField(form, "_dateTimeFormat", New Global.belmemex.util.selection.DateTimeFormat)
        SetField(form, "_menuItemRefArrayList", New ArrayList)
        SetField(form, "_componentRefArrayList", New List(Of ComponentRefAttributes))
        SetField(form, "_toolBar1", New ToolBar)
        SetField(form, "_simplifiedData", New Global.belmemex.simplified.SimplifiedData)
        SetField(form, "_startMode", start_mode)
        Return form
    End Function

    ''' <summary>
    ''' Registry file and component loading, as the constructor does them before the licence check (verify_paths: the
    ''' registry's files checked first, as VerifyPathsExistenceInRegFile does).
    ''' </summary>
    Friend Function LoadComponents(form As MainForm, Optional start_mode As UIMode = UIMode.MCEGold, Optional verify_paths As Boolean = True) As DataSet
        Invoke(form, "LoadRegistryFile", start_mode)
        If verify_paths Then Assert.True(form.VerifyPathsExistenceInRegFile())
        Dim registry_stream = RegistryStream(form)
        Dim components = Invoke(form, "LoadComponentList", registry_stream)
        SetField(form, "_componentArrayList", components)
        registry_stream.Position = 0
        Dim registry As New DataSet
        registry.ReadXml(registry_stream)
        SetField(form, "_suiteName", New RegFile(registry).SuiteName)
        Dim status As New Label
        Call New ComponentInitialization(form).Initialize(CType(components, List(Of ComponentAttributes)), CType(GetField(form, "_componentRefArrayList"), List(Of ComponentRefAttributes)), status)
        SetField(form, "_pdo", form.getComponentRef("PDL"))
        Return registry
    End Function

    ''' <summary>The registry file the window loaded (LoadRegistryFile), decoded into memory.</summary>
    Friend Function RegistryStream(form As MainForm) As MemoryStream
        Return CType(Invoke(form, "getRegistryToMemoryStream", ProgramFolder, GetField(form, "_regFileName")), MemoryStream)
    End Function

    ''' <summary>
    ''' What the licence check gives: the licence (all modes allowed, nothing locked out) and every module activated.
    ''' dss: the licence's further tables, where a test needs them (the mode's table is added to it).
    ''' </summary>
    Friend Sub PassCheck(form As MainForm, app_mode As Global.belmemex.util.AppMode, Optional dss As DataSet = Nothing)
        dss = If(dss, New DataSet)
        Dim modes = dss.Tables.Add("appmode")
        modes.Columns.Add("mode")
        modes.Rows.Add(CInt(app_mode))
        SetField(form, "_licensing", New Global.belmemex.util.Licensing(dss))
        Dim modules = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.UI.MakComponent)), Global.UI.MakComponent)
        Dim access As New DataSet
        Dim table = access.Tables.Add("component")
        table.Columns.Add("id")
        table.Columns.Add("name")
        table.Columns.Add("enable", GetType(Integer))
        SetField(modules, "_componentAccessDS", access)
        SetField(form, "_makComponent", modules)
        form.activeSelection.appMode = app_mode
        SetField(form, "_appmode", app_mode)
    End Sub

    ''' <summary>The connection token the login hands the data layer: a database of the SQL Server stand-in.</summary>
    Friend Function StandInToken(server As StandInFixture, database As String) As Global.belmemex.util.ConnectionToken
        Return New Global.belmemex.util.ConnectionToken(Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", database,
                                                        False, CStr(server.Port), "", Global.belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15)
    End Function

    ''' <summary>Runs SQL on a database of the stand-in with its values as parameters, given as name, value, name, value, ...</summary>
    Friend Function StandInScalar(server As StandInFixture, database As String, sql As String, ParamArray name_values() As Object) As Object
        Using c As New SqlConnection(server.ConnectionString(database)), cmd As New SqlCommand(sql, c)
            For i = 0 To name_values.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(name_values(i)), name_values(i + 1))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' The rights the signed-in agent's groups give, as AgentRights holds them after the login (getAgentOnGroupList rows
    ''' with the rights XML), built here for the test instead of stored through the group rights window.
    ''' </summary>
    Friend Sub GrantAgentRights(form As MainForm, ParamArray rights() As Global.belmemex.util.agentRightsEnum)
        Dim groups As New DataTable("q_belmemex_agent_on_group")
        groups.Columns.Add("rights")
        Dim xml As New Text.StringBuilder("<rights>")
        For Each granted In rights
            xml.Append("<user_right_def><right_id>" & CInt(granted) & "</right_id><isAllowed>1</isAllowed></user_right_def>")
        Next
        groups.Rows.Add(xml.Append("</rights>").ToString)
        SetField(form.activeSelection.agentrights, "_groups", groups)
    End Sub

    ''' <summary>
    ''' Assets > Warning Settings on the selected asset (component AssetManager's menu command): the point clicked in its
    ''' list, the value typed in one of its boxes (TextBoxAlertAbove1, ...), OK.
    ''' </summary>
    Friend Sub SetWarningLimit(form As MainForm, point As String, box As String, value As String)
        form.getComponentRef("AssetManager").methodInterface("showWarningSettings", Nothing)
        Dim window = form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormAssetAA")
        Dim item As ListViewItem = Nothing
        For Each list As ListView In GetField(window, "_listViewPtrList")
            If item Is Nothing Then item = list.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = point)
        Next
        CType(item.ListView.Parent.Parent, TabControl).SelectedTab = CType(item.ListView.Parent, TabPage)
        item.Selected = True
        Invoke(item.ListView, "OnClick", EventArgs.Empty)
        Dim text = CType(window.Controls.Find(box, True)(0), TextBox)
        text.Text = value
        Invoke(text, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        Invoke(text, "OnLostFocus", EventArgs.Empty)
        Invoke(window.Controls.Find("ButtonOK", True)(0), "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A new asset on the site, made through the data layer as the add-asset window makes it (asset template, asset and,
    ''' given a folder, its place on the folder); its UUID. manufacturer: the one the window's list selects, if any.
    ''' nameplate: the values typed in the window's Nameplate tab, by the type code of their field (an_type_code).
    ''' as_type_code: the asset type picked (1 the induction motor, 4 the DC motor). setup: with the test set-up the window
    ''' gives it, its type's global values (FormAddAsset.FillOutTSNumData). limits: with the alert/alarm limits the window
    ''' gives it as its own, its type's global rules that have a value (FormAddAsset.SetDefaultAAFromGlobal).
    ''' </summary>
    Friend Function NewAssetThroughPdl(pdl As Object, name As String, site_code As String, Optional segment_uuid As String = Nothing, Optional manufacturer As Object = Nothing,
                                       Optional nameplate As Dictionary(Of Integer, Double) = Nothing, Optional as_type_code As Integer = 1, Optional setup As Boolean = False, Optional limits As Boolean = False) As String
        Dim template As DataSet = pdl.getAssetTemplate("BELMEMEX", "1", CStr(as_type_code), "")
        If setup Then
            Dim values As DataTable = template.Tables("q_belmemex_ts_num_data_by_asset")
            For Each item As DataRow In pdl.getTestSetupBelmeMexGlobal(CStr(as_type_code)).Tables("q_belmemex_ts_data_by_belmemex_global").Rows
                Dim value As DataRow = values.NewRow
                value("ts_id") = item("ts_id")
                value("data_value") = item("data_value")
                value("rstat_type_code") = 1
                value("lc_IsPending") = 0
                values.Rows.Add(value)
            Next
        End If
        For Each field As DataRow In template.Tables("asset_num_tmp").Rows
            If nameplate Is Nothing OrElse Not nameplate.ContainsKey(CInt(field("an_type_code"))) Then Continue For
            field("data_value") = nameplate(CInt(field("an_type_code")))
            field("asset_org_site") = site_code
        Next
        Dim asset_row As DataRow = template.Tables("asset").NewRow
        asset_row("as_type_code") = as_type_code
        asset_row("as_db_site") = "BELMEMEX"
        asset_row("as_db_id") = 1
        asset_row("user_tag_ident") = name
        asset_row("lc_health_level_id") = 5
        asset_row("asset_org_site") = site_code
        If manufacturer IsNot Nothing Then asset_row("lc_manu_id") = manufacturer
        If limits Then
            Dim own As DataSet = Global.belmemex.util.BelmemexDataset.GetAssetInnerAADataset()
            For Each rule As DataRow In pdl.getGlobalAATemplate(CStr(as_type_code)).Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("value is not null")
                own.Tables(0).Rows.Add(rule("belmemex_mloc_id"), rule("severity_rank"), rule("calc_type"), rule("belmemex_as_sect_id"), rule("value"), Nothing, Nothing, 1)
            Next
            Dim aa As DataRow = template.Tables("q_belmemex_aa_asset_tmp").NewRow
            aa("asset_org_site") = site_code
            aa("rstat_type_code") = 1
            aa("lc_ispending") = 0
            aa("data_value") = Global.belmemex.util.General.DataSetToByteArray(own)
            template.Tables("q_belmemex_aa_asset_tmp").Rows.Add(aa)
            asset_row("lc_aa_local_as") = 1
        End If
        template.Tables("asset").Rows.Add(asset_row)
        If segment_uuid IsNot Nothing Then
            Dim place As DataRow = template.Tables("asset_on_segment").NewRow
            place("asset_org_site") = site_code
            place("segment_site") = site_code
            place("segment_uuid") = segment_uuid
            place("gmt_installed") = "2024-01-01T00:00:00"
            place("lc_ordering_seq") = 1
            place("lc_status") = 1
            place("rstat_type_code") = 1
            template.Tables("asset_on_segment").Rows.Add(place)
        End If
        Dim keys As New DataSet
        pdl.createAsset(template, "", site_code, keys)
        Return keys.Tables("keys").Rows(0)("value").ToString
    End Function

    ''' <summary>The program's windows closed as the user closes them (a component forgets a window when it closes), then the main window.</summary>
    Friend Sub CloseProgram(form As MainForm)
        MessageBoxAnswerer.CloseLeftWindows()
        For Each f As Form In form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)()).Distinct().ToArray()
            If f IsNot form Then f.Close()
        Next
        form.Dispose()
    End Sub

    Friend Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return ProgramFixture.Invoke(target, name, args)
    End Function

    Friend Function GetField(target As Object, name As String) As Object
        Return ProgramFixture.GetField(target, name)
    End Function

    Friend Sub SetField(target As Object, name As String, value As Object)
        ProgramFixture.SetField(target, name, value)
    End Sub

End Module

''' <summary>
''' What the test fixtures that start the main program behind its check share: the SQL Server stand-in its data layer
''' logs in to, the main window (built as NewMainForm builds it), its data layer, the signed-in agent's rights and the
''' reflection the steps are called through. Each fixture adds its own steps, rows and clean-up.
''' </summary>
Public MustInherit Class ProgramFixture
    Implements IDisposable

    ''' <summary>The program folder (the installed layout at the root).</summary>
    Public Shared ReadOnly ProgramFolder As String = BehindTheCheck.ProgramFolder
    Protected ReadOnly _server As New StandInFixture
    Public ReadOnly Form As MainForm

    ''' <summary>start_mode: the mode the command line gives (-am: UIMode.AccountManager).</summary>
    Protected Sub New(Optional start_mode As UIMode = UIMode.MCEGold)
        Form = NewMainForm(start_mode)
        MessageBoxAnswerer.KeepLeftWindows = True
    End Sub

    Public ReadOnly Property Pdl As Object
        Get
            Return Form.getComponentRef("PDL")
        End Get
    End Property

    ''' <summary>
    ''' The rights the signed-in agent's groups give, as AgentRights holds them after the login (getAgentOnGroupList rows
    ''' with the rights XML), built here for the test instead of stored through the group rights window.
    ''' </summary>
    Public Sub GrantRights(ParamArray rights() As Global.belmemex.util.agentRightsEnum)
        GrantAgentRights(Form, rights)
    End Sub

    Public Shared Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Public Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    Public Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

    ''' <summary>A control or other member of a form the component made (its designer fields are not public).</summary>
    Public Shared Function Member(target As Object, name As String) As Object
        Dim t As Type = target.GetType
        While t IsNot Nothing
            Dim p = t.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target)
            Dim f = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            t = t.BaseType
        End While
        Throw New MissingMemberException(target.GetType.Name, name)
    End Function

    ''' <summary>
    ''' The Analyst GUI's Test History of the selected asset (the container's button), the technology's button and the test
    ''' type's tab, then a double-click on its first test's column: a saved test reopened as the user reopens it.
    ''' </summary>
    Public Shared Sub ReopenFromAnalystTestHistory(container As Form, technology_button As String, tab_text As String)
        Invoke(container.Controls.Find("btnTestHistory", True).Single, "OnClick", EventArgs.Empty)
        Application.DoEvents()
        Dim history = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "TestHistoryForm")
        CType(history.Controls.Find(technology_button, True).Single, Button).PerformClick()
        Dim tabs = AllControls(history).OfType(Of TabControl).Single(Function(t) t.TabPages.Cast(Of TabPage).Any(Function(p) p.Text = tab_text))
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) p.Text = tab_text)
        Invoke(tabs, "OnClick", EventArgs.Empty)
        Application.DoEvents()
        Dim spread As Control = AllControls(tabs.SelectedTab).Single(Function(c) c.GetType.Name = "FpSpread")
        Dim cell = CType(Invoke(spread, "CellRect", 0, 0), Drawing.Rectangle)
        Invoke(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, 2, 0))
        Invoke(spread, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 2, 2, 0))
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

    ''' <summary>The windows the test's runs left open closed on their own threads, as the program's exit closes them (their closing handlers run).</summary>
    Protected Sub CloseLeftWindows()
        MessageBoxAnswerer.CloseLeftWindows()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        CloseLeftWindows()
        _server.Dispose()
    End Sub

End Class

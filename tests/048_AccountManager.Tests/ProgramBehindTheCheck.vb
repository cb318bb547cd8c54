Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main program started in its account-manager mode (MCEGold.exe -am) as it stands once its licence check has
''' passed, with its data layer logged in to a database of the SQL Server stand-in (the schema of
''' 010_pjtConvert/db/MCEGold.sql). The main window is built without its constructor (which runs the check and ends
''' without a licence); then the program's own steps follow: its registry file Req\mcegoldam.reg loads the components
''' by reflection, the licence and modules the check would have given are built here, and the data layer gets the
''' connection token the login would hand it.
''' </summary>
Public NotInheritable Class ProgramBehindTheCheck
    Inherits ProgramFixture

    Public Const DatabaseName As String = "accountmanager_tests"
    Public Const SiteCode As String = "000003F000000001"
    Public Const RoleSite As String = "000003F0066FD34F"
    Public ReadOnly AgentUuid As Guid = Guid.NewGuid
    Private ReadOnly _registryStream As MemoryStream

    ''' <summary>password_policy: the server's password requirements (db_info.acm_data_value), "" for none; mode: the application mode (NetworkDesktop: the main program started without -am, registry Req\mcegold.reg).</summary>
    Public Sub New(Optional password_policy As String = "", Optional mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.AccountManager)
        MyBase.New(If(mode = Global.belmemex.util.AppMode.AccountManager, UIMode.AccountManager, UIMode.MCEGold))
        _server.CreateDatabaseWithSchema(DatabaseName)
        ' The logged-in administrator, the site, the account roles and the server's settings.
        Dim virtual_segment = Guid.NewGuid
        ' The server's settings as the data layer keeps them (encoded).
        Dim info As Byte() = Nothing
        Global.belmemex.util.General.WriteEncodedXMLFile("<db_info><enterprise><id>1008</id><name>Plant Co</name></enterprise><seats><licensed>5</licensed></seats><sites><licensed>5</licensed></sites></db_info>", info)
        Exec("update db_info set data_value = @info, acm_data_value = @acm;" &
             "insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code, enterprise_id, lc_virtual_sg) values (@site, 'Plant', 'Plant', @site, 1, 2, 1, 1008, @sg);" &
             "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg, 'Plant', 1, 1);" &
             "insert into segment_on_site (site_code, segment_UUID) values (@site, @sg);" &
             "insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, 'Administrator', '0000000000000000', 1, 3, @site, 1, 1);" &
             "insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code, password, agent_creation_orig, status) values (@uuid, 'Administrator', 'Ada', 'Admin', 1, '', '1', 1);" &
             "insert into agent_role (ag_role_type_code, agent_uuid, ag_role_db_site, ag_role_db_id, org_agent_site) values (0, @uuid, @role_site, 0, @site);" &
             "insert into agent_on_site (agent_uuid, site_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, @site, @site, 1, 1)",
             "@info", info,
             "@acm", password_policy, "@site", SiteCode, "@sg", virtual_segment, "@uuid", AgentUuid, "@role_site", RoleSite)

        ' The program's steps before and after the check (BehindTheCheck, linked from the main program's tests), from the
        ' command line -am (ParseCommandLineArgs).
        SetField(Form, "_frmSplash", New Global.UI.SplashScreen)
        LoadComponents(Form, If(mode = Global.belmemex.util.AppMode.AccountManager, UIMode.AccountManager, UIMode.MCEGold))
        _registryStream = RegistryStream(Form)
        ' The component keeps its open windows and its selection in shared fields, one account manager a process: a
        ' further main window in this test process starts them afresh, as a new process would.
        Dim component = Form.getComponentRef("AccountManager").GetType().Assembly
        For Each list In component.GetType("AccountManager.belmemex.accountmanager.clsFormRef").GetFields(BindingFlags.Public Or BindingFlags.Static)
            CType(list.GetValue(Nothing), ArrayList).Clear()
        Next
        component.GetType("AccountManager.belmemex.accountmanager.clsAccountManagerUtil").GetField("ASI").SetValue(Nothing, Activator.CreateInstance(component.GetType("AccountManager.belmemex.accountmanager.ActiveSelection")))

        ' What the licence check gives: the account-manager mode allowed, the enterprise and every module activated.
        Dim dss As New DataSet
        dss.Tables.Add("serial").Columns.Add("number")
        dss.Tables("serial").Rows.Add("1001")
        dss.Tables.Add("enterprise_info").Columns.Add("id")
        dss.Tables("enterprise_info").Rows.Add("1008")
        PassCheck(Form, mode, dss)

        ' What the login gives: the agent and the data layer's connection to the database.
        Form.activeSelection.agent.agent_uuid = AgentUuid.ToString
        Form.activeSelection.agent.agent_org_site = SiteCode
        Form.activeSelection.site.site_code = SiteCode
        Pdl.inititializePDO(mode, Nothing, Nothing, ProgramFolder, StandInToken(_server, DatabaseName))
        Invoke(Form, "InitializeLocalPdo", mode, Nothing)
    End Sub

    ''' <summary>The start-up components of the registry file, as the constructor starts them after the log-in.</summary>
    Public Sub StartUpComponents()
        Invoke(Form, "InitializeStartUpComponent", _registryStream)
    End Sub

    Public ReadOnly Property AccountManager As Object
        Get
            Return Form.getComponentRef("AccountManager")
        End Get
    End Property

    Public Function Scalar(sql As String, ParamArray name_values() As Object) As Object
        Return StandInScalar(_server, DatabaseName, sql, name_values)
    End Function

    Public Sub Exec(sql As String, ParamArray name_values() As Object)
        Scalar(sql, name_values)
    End Sub

    Public Overrides Sub Dispose()
        ' Closed, not only disposed: the component forgets its navigator when the navigator closes.
        CloseProgram(Form)
        MyBase.Dispose()
    End Sub
End Class

''' <summary>The account manager's windows driven as their user drives them.</summary>
Friend Module WindowControls

    ''' <summary>The control of that name on the form.</summary>
    Friend Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Clicks a button as its user does (its Click handlers), on its tab page brought forward first.</summary>
    Friend Sub Click(f As Control, name As String)
        Dim button = Find(Of Button)(f, name)
        Dim parent = button.Parent
        While parent IsNot Nothing
            If TypeOf parent Is TabPage Then CType(parent.Parent, TabControl).SelectedTab = CType(parent, TabPage)
            parent = parent.Parent
        End While
        button.PerformClick()
    End Sub

    ''' <summary>Selects the node of that path in the account navigator's tree (AfterSelect follows).</summary>
    Friend Sub SelectNode(navigator As Form, ParamArray path() As String)
        Dim tree = Find(Of TreeView)(navigator, "TreeViewManager")
        Dim nodes = tree.Nodes(0).Nodes
        Dim node As TreeNode = Nothing
        For Each name In path
            node = nodes.Cast(Of TreeNode)().SingleOrDefault(Function(n) n.Text = name)
            Assert.True(node IsNot Nothing, name & " not among: " & String.Join(", ", nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
            nodes = node.Nodes
        Next
        tree.SelectedNode = node
    End Sub

End Module

Imports System.Data.SqlClient
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main program as it stands once its licence check has passed, logged in as a field tester on the network: its data
''' layer on the network database and, as the login gives it in that mode, a second data layer on the local database (both
''' databases of the SQL Server stand-in, with the schema of 010_pjtConvert/db/MCEGold.sql). The main window is built
''' without its constructor (which runs the check and ends without a licence); then the program's own steps follow: its
''' registry file Req\mcegold.reg loads the components by reflection, the licence the check would have given is built
''' here, and the data layers get the connection tokens the login would hand them.
''' </summary>
Public NotInheritable Class ProgramBehindTheCheck
    Implements IDisposable

    ''' <summary>The program folder (the installed layout at the root).</summary>
    Public Shared ReadOnly ProgramFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install", "UI"))

    Public Const NetworkDatabase As String = "datasync_network"
    Public Const LocalDatabase As String = "datasync_local"
    Public Const SiteCode As String = "000003F000000001"
    Public Const RoleSite As String = "000003F0066FD34F"
    Public ReadOnly AgentUuid As Guid = Guid.NewGuid
    ''' <summary>The site's folder (its virtual segment).</summary>
    Public ReadOnly VirtualSegment As Guid = Guid.NewGuid
    Public ReadOnly Form As MainForm
    Private ReadOnly _server As New StandInFixture

    ''' <summary>mode: the application mode the licence and the login give (the local database only as a field tester on the network).</summary>
    Public Sub New(Optional mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.FieldTesterNetwork)
        _server.CreateDatabaseWithSchema(NetworkDatabase)
        _server.CreateDatabaseWithSchema(LocalDatabase)
        ' The network database: its version, the site and the logged-in administrator.
        Dim virtual_segment = VirtualSegment
        Exec(NetworkDatabase, "insert into db_info (version_id, db_version, data_value) values (1040, '1040.0.0', @info);" &
             "insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code, enterprise_id, lc_virtual_sg) values (@site, 'Plant', 'Plant', @site, 1, 2, 1, 1008, @sg);" &
             "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg, 'Plant', 1, 1);" &
             "insert into segment_on_site (site_code, segment_UUID) values (@site, @sg);" &
             "insert into agent_type (agent_db_site, agent_db_id, agent_type_code) values (@site, 0, 3), ('0000000000000000', 1, 3);" &
             "insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, 'Administrator', @site, 0, 3, @site, 1, 1);" &
             "insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code, password, agent_creation_orig, status) values (@uuid, 'Administrator', 'Ada', 'Admin', 1, '', '1', 1);" &
             "insert into agent_role (ag_role_type_code, agent_uuid, ag_role_db_site, ag_role_db_id, org_agent_site) values (0, @uuid, @role_site, 0, @site);" &
             "insert into agent_on_site (agent_uuid, site_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, @site, @site, 1, 1)",
             "@info", "<db_info><enterprise><id>1008</id><name>Plant Co</name></enterprise></db_info>",
             "@site", SiteCode, "@sg", virtual_segment, "@uuid", AgentUuid, "@role_site", RoleSite)
        ' The local database: the same version.
        Exec(LocalDatabase, "insert into db_info (version_id, db_version, data_value) values (1040, '1040.0.0', '')")

        Form = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MainForm)), MainForm)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(Form, Nothing)
        Form.activeSelection = New Global.belmemex.util.selection.ActiveSelection
        Invoke(Form, "InitializeComponent")
        SetField(Form, "_frmSplash", New Global.UI.SplashScreen)
        SetField(Form, "_uiAssemblyLocation", ProgramFolder)
        SetField(Form, "_timeZone", New Global.belmemex.util.selection.TimeZone)
        SetField(Form, "_dateTimeFormat", New Global.belmemex.util.selection.DateTimeFormat)
        SetField(Form, "_menuItemRefArrayList", New ArrayList)
        SetField(Form, "_componentRefArrayList", New List(Of ComponentRefAttributes))
        SetField(Form, "_toolBar1", New ToolBar)
        SetField(Form, "_startMode", UIMode.MCEGold)

        ' The registry file and the component loading, as the constructor does them before the check.
        Invoke(Form, "LoadRegistryFile", UIMode.MCEGold)
        Assert.True(Form.VerifyPathsExistenceInRegFile())
        Dim registry_stream = CType(Invoke(Form, "getRegistryToMemoryStream", ProgramFolder, GetField(Form, "_regFileName")), MemoryStream)
        Dim components = Invoke(Form, "LoadComponentList", registry_stream)
        SetField(Form, "_componentArrayList", components)
        registry_stream.Position = 0
        Dim registry As New DataSet
        registry.ReadXml(registry_stream)
        SetField(Form, "_suiteName", New RegFile(registry).SuiteName)
        Call New ComponentInitialization(Form).Initialize(CType(components, List(Of ComponentAttributes)), CType(GetField(Form, "_componentRefArrayList"), List(Of ComponentRefAttributes)), New Label)
        SetField(Form, "_pdo", Form.getComponentRef("PDL"))

        ' What the licence check gives: the field tester's network mode allowed and every module activated.
        Dim dss As New DataSet
        dss.Tables.Add("appmode").Columns.Add("mode")
        dss.Tables("appmode").Rows.Add(CInt(mode))
        dss.Tables.Add("serial").Columns.Add("number")
        dss.Tables("serial").Rows.Add("1001")
        dss.Tables.Add("enterprise_info").Columns.Add("id")
        dss.Tables("enterprise_info").Rows.Add("1008")
        SetField(Form, "_licensing", New Global.belmemex.util.Licensing(dss))
        Dim modules = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.UI.MakComponent)), Global.UI.MakComponent)
        Dim access As New DataSet
        Dim table = access.Tables.Add("component")
        table.Columns.Add("id")
        table.Columns.Add("name")
        table.Columns.Add("enable", GetType(Integer))
        SetField(modules, "_componentAccessDS", access)
        SetField(Form, "_makComponent", modules)
        Form.activeSelection.appMode = mode
        SetField(Form, "_appmode", mode)

        ' What the login gives: the agent, the data layer's connection to the network database and, in this mode, the
        ' local data layer (a copy of the data layer, InitializeLocalPdo) on the local database.
        Form.activeSelection.agent.agent_uuid = AgentUuid.ToString
        Form.activeSelection.agent.agent_org_site = SiteCode
        Form.activeSelection.site.site_code = SiteCode
        Pdl.inititializePDO(mode, Form.Licensing, Nothing, ProgramFolder, Token(NetworkDatabase))
        If mode = Global.belmemex.util.AppMode.FieldTesterNetwork Then
            Dim local = Pdl.Clone()
            local.inititializePDO(Global.belmemex.util.AppMode.Tester, Nothing, Nothing, ProgramFolder, Token(LocalDatabase))
            SetField(Form, "_localPDO", local)
        End If
        Form.activeSelection.agentrights.setpdoRef(Pdl)
    End Sub

    ''' <summary>
    ''' The rights the signed-in agent's groups give, as AgentRights holds them after the login (getAgentOnGroupList rows
    ''' with the rights XML); the schema keeps no rights column, so the rows are built here.
    ''' </summary>
    Public Sub GrantRights(ParamArray rights() As Global.belmemex.util.agentRightsEnum)
        Dim groups As New DataTable("q_belmemex_agent_on_group")
        groups.Columns.Add("rights")
        Dim xml As New Text.StringBuilder("<rights>")
        For Each granted In rights
            xml.Append("<user_right_def><right_id>" & CInt(granted) & "</right_id><isAllowed>1</isAllowed></user_right_def>")
        Next
        groups.Rows.Add(xml.Append("</rights>").ToString)
        SetField(Form.activeSelection.agentrights, "_groups", groups)
    End Sub

    Private Function Token(database As String) As Global.belmemex.util.ConnectionToken
        Return New Global.belmemex.util.ConnectionToken(Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", database,
                                                        False, CStr(_server.Port), "", Global.belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15)
    End Function

    ''' <summary>A new asset on the site's folder, made through the data layer as the add-asset window makes it (asset template, asset and its place on the folder).</summary>
    Public Function NewAsset(name As String) As String
        Dim template As DataSet = Pdl.getAssetTemplate("BELMEMEX", "1", "1", "")
        Dim asset_row As DataRow = template.Tables("asset").NewRow
        asset_row("as_type_code") = 1
        asset_row("as_db_site") = "BELMEMEX"
        asset_row("as_db_id") = 1
        asset_row("user_tag_ident") = name
        asset_row("lc_health_level_id") = 5
        asset_row("asset_org_site") = SiteCode
        template.Tables("asset").Rows.Add(asset_row)
        Dim place As DataRow = template.Tables("asset_on_segment").NewRow
        place("asset_org_site") = SiteCode
        place("segment_site") = SiteCode
        place("segment_uuid") = VirtualSegment.ToString
        place("gmt_installed") = "2024-01-01T00:00:00"
        place("lc_ordering_seq") = 1
        place("lc_status") = 1
        place("rstat_type_code") = 1
        template.Tables("asset_on_segment").Rows.Add(place)
        Dim keys As New DataSet
        Pdl.createAsset(template, "", SiteCode, keys)
        Return keys.Tables("keys").Rows(0)("value").ToString
    End Function

    Public ReadOnly Property Pdl As Object
        Get
            Return Form.getComponentRef("PDL")
        End Get
    End Property

    Public Function Scalar(database As String, sql As String, ParamArray name_values() As Object) As Object
        Using c As New SqlConnection(_server.ConnectionString(database)), cmd As New SqlCommand(sql, c)
            For i = 0 To name_values.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(name_values(i)), name_values(i + 1))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Exec(database As String, sql As String, ParamArray name_values() As Object)
        Scalar(database, sql, name_values)
    End Sub

    Friend Shared Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Friend Shared Function GetField(target As Object, name As String) As Object
        Return target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    Friend Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)()).Distinct().ToArray()
            If f IsNot Form Then f.Close()
        Next
        Form.Dispose()
        _server.Dispose()
    End Sub
End Class

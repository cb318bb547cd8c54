Imports System.Data.SqlClient
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main window as it stands once its licence check and login have passed (see
''' tests/016_UI.Tests/BehindTheCheck.vb): the registry file read and its components loaded from the
''' program folder, the licence the check would give built here, the data layer given the connection
''' the login would hand it (a database on the SQL Server stand-in with the schema), and the
''' signed-in agent, site and selected asset in the active selection.
''' </summary>
Public NotInheritable Class MainWindow
    Implements IDisposable

    Public Shared ReadOnly ProgramFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install", "UI"))
    Public Const Database As String = "messaging_tests"
    Public Const Site As String = "S400"

    Public ReadOnly Form As MainForm
    Public ReadOnly AgentUuid As String = Guid.NewGuid.ToString.ToUpper
    Private ReadOnly _server As New StandInFixture

    Public Sub New(Optional ByVal app_mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.NetworkDesktop)
        _server.CreateDatabaseWithSchema(Database)
        Form = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MainForm)), MainForm)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(Form, Nothing)
        Form.activeSelection = New Global.belmemex.util.selection.ActiveSelection
        Invoke(Form, "InitializeComponent")
        SetField(Form, "_uiAssemblyLocation", ProgramFolder)
        SetField(Form, "_timeZone", New Global.belmemex.util.selection.TimeZone)
        SetField(Form, "_dateTimeFormat", New Global.belmemex.util.selection.DateTimeFormat)
        SetField(Form, "_menuItemRefArrayList", New ArrayList)
        SetField(Form, "_componentRefArrayList", New List(Of ComponentRefAttributes))
        SetField(Form, "_toolBar1", New ToolBar)
        SetField(Form, "_startMode", UIMode.MCEGold)

        ' The registry file and the components, as the constructor loads them before the licence check.
        Invoke(Form, "LoadRegistryFile", UIMode.MCEGold)
        Dim registry_stream = CType(Invoke(Form, "getRegistryToMemoryStream", ProgramFolder, GetField(Form, "_regFileName")), MemoryStream)
        Dim components = Invoke(Form, "LoadComponentList", registry_stream)
        SetField(Form, "_componentArrayList", components)
        registry_stream.Position = 0
        Dim registry As New DataSet
        registry.ReadXml(registry_stream)
        SetField(Form, "_suiteName", New RegFile(registry).SuiteName)
        Call New ComponentInitialization(Form).Initialize(CType(components, List(Of ComponentAttributes)), CType(GetField(Form, "_componentRefArrayList"), List(Of ComponentRefAttributes)), New Label)
        SetField(Form, "_pdo", Form.getComponentRef("PDL"))

        ' What the licence check gives: the licence for the mode, every module activated.
        Dim dss As New DataSet
        dss.Tables.Add("appmode").Columns.Add("mode")
        dss.Tables("appmode").Rows.Add(CInt(app_mode))
        SetField(Form, "_licensing", New Global.belmemex.util.Licensing(dss))
        Dim modules = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.UI.MakComponent)), Global.UI.MakComponent)
        Dim access As New DataSet
        Dim table = access.Tables.Add("component")
        table.Columns.Add("id")
        table.Columns.Add("name")
        table.Columns.Add("enable", GetType(Integer))
        SetField(modules, "_componentAccessDS", access)
        SetField(Form, "_makComponent", modules)
        Form.activeSelection.appMode = app_mode
        SetField(Form, "_appmode", app_mode)

        ' What the login hands the data layer: the mode and the SQL connection.
        Pdl.inititializePDO(app_mode, Nothing, Nothing, ProgramFolder,
            New Global.belmemex.util.ConnectionToken(Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", Database,
                                                     False, CStr(_server.Port), "", Global.belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15))

        ' The signed-in agent and the site, as rows of the database and in the active selection.
        Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES (@p0, 7, 400, 'Plant 4', 'Plant 4', 1)", Site)
        Exec("INSERT INTO agent (agent_uuid, name, org_agent_site, rstat_type_code) VALUES (@p0, 'Ann', @p1, 1)", AgentUuid, Site)
        Exec("INSERT INTO belmemex_agent (agent_uuid, first_name, last_name, logon, rstat_type_code) VALUES (@p0, 'Ann', 'Lee', 'ann', 1)", AgentUuid)
        ' One asset type (an induction motor of the motor class) and the health level the assets join.
        Exec("INSERT INTO ref_belmemex_asset_class (belmemex_as_class_id, belmemex_as_class_name) VALUES (1, 'Motor')")
        Exec("INSERT INTO ref_belmemex_asset_type (as_type_code, as_db_site, as_db_id, belmemex_as_type_id, belmemex_as_class_id, belmemex_as_type_name) VALUES (901, 'R', 0, 1, 1, 'Induction Motor')")
        Exec("INSERT INTO asset_type (as_db_site, as_db_id, as_type_code) VALUES ('R', 0, 901)")
        Exec("INSERT INTO health_level_type (health_lev_type_code, belmemex_health_name, name) VALUES (1, 'Good', 'Good')")
        With Form.activeSelection
            .agent.agent_uuid = AgentUuid
            .agent.agent_org_site = Site
            .agent.agent_name = "Ann Lee"
            .site.site_code = Site
        End With
    End Sub

    Public ReadOnly Property Pdl As Object
        Get
            Return Form.getComponentRef("PDL")
        End Get
    End Property

    Public Function Component(ByVal name As String) As Object
        Return Form.getComponentRef(name)
    End Function

    ''' <summary>An asset of type 1 (AC induction motor) on a segment of the site, made the selected asset.</summary>
    Public Function SelectNewAsset(ByVal name As String) As String
        Dim uuid As String = Guid.NewGuid.ToString.ToUpper
        Dim segment As String = Guid.NewGuid.ToString.ToUpper
        Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 901, 'R', 0, @p1, @p2, 1, 1)", uuid, Site, name)
        Exec("INSERT INTO segment (segment_UUID, user_tag_ident, rstat_type_code) VALUES (@p0, 'Line 1', 1)", segment)
        Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES (@p0, @p1, 1)", Site, segment)
        Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, segment_id, rstat_type_code) VALUES (@p0, @p1, '2024-01-01', @p2, @p2, 5, 1)", uuid, segment, Site)
        With Form.activeSelection
            .nodeType = "asset"
            .asset.asset_UUID = uuid
            .asset.asset_org_site = Site
            .asset.name = name
            .asset.as_type_code = "901"
            .asset.as_db_site = "R"
            .asset.as_db_id = "0"
            .asset.belmemex_as_type_id = "1"
            .asset.asset_segmentsite = Site
            .asset.asset_segment_uuid = segment
        End With
        Return uuid
    End Function

    ''' <summary>
    ''' The rights the signed-in agent's groups give, as AgentRights holds them after the login
    ''' (getAgentOnGroupList rows with the rights XML); the data layer has no definition of that
    ''' list yet, so the rows are built here.
    ''' </summary>
    Public Sub GrantRights(ParamArray rights() As Global.belmemex.util.agentRightsEnum)
        GrantRights(Form, rights)
    End Sub

    ''' <summary>As GrantRights, for the signed-in agent of any main window behind the check.</summary>
    Public Shared Sub GrantRights(ByVal form As MainForm, ParamArray rights() As Global.belmemex.util.agentRightsEnum)
        Dim groups As New DataTable("q_belmemex_agent_on_group")
        groups.Columns.Add("rights")
        Dim xml As New Text.StringBuilder("<rights>")
        For Each granted In rights
            xml.Append("<user_right_def><right_id>" & CInt(granted) & "</right_id><isAllowed>1</isAllowed></user_right_def>")
        Next
        groups.Rows.Add(xml.Append("</rights>").ToString)
        SetField(form.activeSelection.agentrights, "_groups", groups)
    End Sub

    ''' <summary>Runs SQL with its values as parameters @p0, @p1, ...</summary>
    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Using c As New SqlConnection(_server.ConnectionString(Database)), cmd As New SqlCommand(sql, c)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Using c As New SqlConnection(_server.ConnectionString(Database)), cmd As New SqlCommand(sql, c)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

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

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            f.Dispose()
        Next
        ' The program's process would end here, and with it the Message Center's one-window flag and slot (shared
        ' fields), which a disposed window leaves set.
        Dim messaging = AppDomain.CurrentDomain.GetAssemblies.FirstOrDefault(Function(a) a.GetName.Name = "Messaging")
        If messaging IsNot Nothing Then
            messaging.GetType("Messaging.belmemex.Messaging.FormNotes").GetField("FormOpen").SetValue(Nothing, False)
            messaging.GetType("Messaging.belmemex.Messaging.clsFormRef").GetField("MessageForm").SetValue(Nothing, Nothing)
        End If
        _server.Dispose()
    End Sub

End Class

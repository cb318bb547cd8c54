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
    Inherits ProgramFixture

    Public Const Database As String = "messaging_tests"
    Public Const Site As String = "S400"

    Public ReadOnly AgentUuid As String = Guid.NewGuid.ToString.ToUpper

    Public Sub New(Optional ByVal app_mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.NetworkDesktop)
        MyBase.New()
        _server.CreateDatabaseWithSchema(Database)
        ' The program's steps before and after the check (the registry file and the components, the licence for the mode
        ' with every module activated: tests/016_UI.Tests/BehindTheCheck.vb, linked here).
        LoadComponents(Form, verify_paths:=False)
        PassCheck(Form, app_mode)

        ' What the login hands the data layer: the mode and the SQL connection.
        Pdl.inititializePDO(app_mode, Nothing, Nothing, ProgramFolder, StandInToken(_server, Database))
        ' The signed-in agent (an account as the account manager makes it) and the site, as rows of the database and in the active selection.
        Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES (@p0, 7, 400, 'Plant 4', 'Plant 4', 1)", Site)
        Exec("INSERT INTO agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) VALUES (@p0, 'Ann', '0000000000000000', 1, 3, @p1, 1)", AgentUuid, Site)
        Exec("INSERT INTO belmemex_agent (agent_uuid, first_name, last_name, logon, rstat_type_code) VALUES (@p0, 'Ann', 'Lee', 'ann', 1)", AgentUuid)
        With Form.activeSelection
            .agent.agent_uuid = AgentUuid
            .agent.agent_org_site = Site
            .agent.agent_name = "Ann Lee"
            .site.site_code = Site
        End With
    End Sub

    Public Function Component(ByVal name As String) As Object
        Return Form.getComponentRef(name)
    End Function

    ''' <summary>An induction motor (the schema's asset type 1, code 1 of BELMEMEX) in good health on a segment of the site, made the selected asset.</summary>
    Public Function SelectNewAsset(ByVal name As String) As String
        Dim uuid As String = Guid.NewGuid.ToString.ToUpper
        Dim segment As String = Guid.NewGuid.ToString.ToUpper
        Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, @p2, 5, 1)", uuid, Site, name)
        Exec("INSERT INTO segment (segment_UUID, user_tag_ident, rstat_type_code) VALUES (@p0, 'Line 1', 1)", segment)
        Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES (@p0, @p1, 1)", Site, segment)
        Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, segment_id, rstat_type_code) VALUES (@p0, @p1, '2024-01-01', @p2, @p2, 5, 1)", uuid, segment, Site)
        With Form.activeSelection
            .nodeType = "asset"
            .asset.asset_UUID = uuid
            .asset.asset_org_site = Site
            .asset.name = name
            .asset.as_type_code = "1"
            .asset.as_db_site = "BELMEMEX"
            .asset.as_db_id = "1"
            .asset.belmemex_as_type_id = "1"
            .asset.asset_segmentsite = Site
            .asset.asset_segment_uuid = segment
        End With
        Return uuid
    End Function

    ''' <summary>As GrantRights, for the signed-in agent of any main window behind the check.</summary>
    Public Overloads Shared Sub GrantRights(ByVal form As MainForm, ParamArray rights() As Global.belmemex.util.agentRightsEnum)
        GrantAgentRights(form, rights)
    End Sub

    ''' <summary>Runs SQL with its values as parameters @p0, @p1, ...</summary>
    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Scalar(sql, values)
    End Sub

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Return StandInScalar(_server, Database, sql, values.SelectMany(Function(v, i) {"@p" & i, v}).ToArray)
    End Function

    Public Overrides Sub Dispose()
        CloseLeftWindows()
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
        MyBase.Dispose()
    End Sub
End Class

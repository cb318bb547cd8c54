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
    Inherits ProgramFixture

    Public Const NetworkDatabase As String = "datasync_network"
    Public Const LocalDatabase As String = "datasync_local"
    Public Const SiteCode As String = "000003F000000001"
    Public Const RoleSite As String = "000003F0066FD34F"
    Public ReadOnly AgentUuid As Guid = Guid.NewGuid
    ''' <summary>The site's folder (its virtual segment).</summary>
    Public ReadOnly VirtualSegment As Guid = Guid.NewGuid

    ''' <summary>mode: the application mode the licence and the login give (the local database only as a field tester on the network).</summary>
    Public Sub New(Optional mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.FieldTesterNetwork)
        MyBase.New()
        _server.CreateDatabaseWithSchema(NetworkDatabase)
        _server.CreateDatabaseWithSchema(LocalDatabase)
        ' The network database: its server settings, the site and the logged-in administrator.
        Dim virtual_segment = VirtualSegment
        Exec(NetworkDatabase, "update db_info set data_value = @info;" &
             "insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code, enterprise_id, lc_virtual_sg) values (@site, 'Plant', 'Plant', @site, 1, 2, 1, 1008, @sg);" &
             "insert into segment (segment_UUID, name, is_virtual, rstat_type_code) values (@sg, 'Plant', 1, 1);" &
             "insert into segment_on_site (site_code, segment_UUID) values (@site, @sg);" &
             "insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, 'Administrator', '0000000000000000', 1, 3, @site, 1, 1);" &
             "insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code, password, agent_creation_orig, status) values (@uuid, 'Administrator', 'Ada', 'Admin', 1, '', '1', 1);" &
             "insert into agent_role (ag_role_type_code, agent_uuid, ag_role_db_site, ag_role_db_id, org_agent_site) values (0, @uuid, @role_site, 0, @site);" &
             "insert into agent_on_site (agent_uuid, site_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, @site, @site, 1, 1)",
             "@info", "<db_info><enterprise><id>1008</id><name>Plant Co</name></enterprise></db_info>",
             "@site", SiteCode, "@sg", virtual_segment, "@uuid", AgentUuid, "@role_site", RoleSite)
        ' The program's steps before and after the check (BehindTheCheck, linked from the main program's tests).
        SetField(Form, "_frmSplash", New Global.UI.SplashScreen)
        LoadComponents(Form)

        ' What the licence check gives: the field tester's network mode allowed and every module activated.
        Dim dss As New DataSet
        dss.Tables.Add("serial").Columns.Add("number")
        dss.Tables("serial").Rows.Add("1001")
        dss.Tables.Add("enterprise_info").Columns.Add("id")
        dss.Tables("enterprise_info").Rows.Add("1008")
        PassCheck(Form, mode, dss)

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

    Private Function Token(database As String) As Global.belmemex.util.ConnectionToken
        Return StandInToken(_server, database)
    End Function

    ''' <summary>
    ''' A new asset on the site's folder, made through the data layer as the add-asset window makes it (asset template, asset
    ''' and its place on the folder) with the nameplate values typed in (by their type codes).
    ''' </summary>
    Public Function NewAsset(name As String, Optional nameplate As Dictionary(Of Integer, Double) = Nothing) As String
        Return NewAssetThroughPdl(Pdl, name, SiteCode, VirtualSegment.ToString, Nothing, nameplate)
    End Function

    Public Function Scalar(database As String, sql As String, ParamArray name_values() As Object) As Object
        Return StandInScalar(_server, database, sql, name_values)
    End Function

    Public Sub Exec(database As String, sql As String, ParamArray name_values() As Object)
        Scalar(database, sql, name_values)
    End Sub

    Public Overrides Sub Dispose()
        CloseProgram(Form)
        MyBase.Dispose()
    End Sub
End Class

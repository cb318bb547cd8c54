Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' A database of the SQL Server stand-in with the program's schema (010_pjtConvert/db/MCEGold.sql), one site, one user and
''' one motor in it (and its version row), and the component's data layer logged in to it (the connection token the login hands it).
''' </summary>
Public NotInheritable Class ReportDatabase
    Implements IDisposable

    Public Const DatabaseName As String = "report_tests"
    Public Const SiteCode As String = "000003F000000001"
    Public ReadOnly AgentUuid As Guid = Guid.NewGuid
    Public ReadOnly AssetUuid As String
    Private ReadOnly _server As New StandInFixture

    Public Sub New()
        _server.CreateDatabaseWithSchema(DatabaseName)
        Exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", "@site", SiteCode)
        Exec("insert into belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code) values (@agent, 'jdoe', 'Jane', 'Doe', 1)", "@agent", AgentUuid)
        Exec("insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, rstat_type_code) values (@agent, 'jdoe', '0000000000000000', 1, 3, @site, 1)", "@agent", AgentUuid, "@site", SiteCode)
        AssetUuid = NewAsset(DataLayer(New MainWindow()), "Motor 1")
    End Sub

    ''' <summary>The motor's measurement location of a location id.</summary>
    Public Function Location(mloc As Integer) As Guid
        Using c As New SqlConnection(_server.ConnectionString(DatabaseName)), cmd As New SqlCommand("select UUID from meas_location where asset_UUID = @a and lc_belmemex_mloc_id = @m", c)
            cmd.Parameters.AddWithValue("@a", New Guid(AssetUuid))
            cmd.Parameters.AddWithValue("@m", mloc)
            c.Open()
            Return CType(cmd.ExecuteScalar(), Guid)
        End Using
    End Function

    ''' <summary>The data layer (component "PDL" from the program folder) logged in to this database.</summary>
    Private Function DataLayer(main_window As MainWindow) As Object
        Dim pdl As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(ReportComponent.ProgramBin, "PDL.dll")).GetType("PDL.belmemex.pdl.PDL", True))
        pdl.setLocation = ReportComponent.ProgramBin
        pdl.setMCEGoldRef(main_window)
        pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ReportComponent.ProgramBin,
                            New Global.belmemex.util.ConnectionToken(Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                                                                     False, CStr(_server.Port), "", Global.belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15))
        Return pdl
    End Function

    ''' <summary>
    ''' A motor on a folder of the site, made through the data layer as the add-asset window makes it, with its nameplate
    ''' typed in (voltage 460, HP 50, FLA 62.5, speed 1780).
    ''' </summary>
    Private Shared Function NewAsset(pdl As Object, name As String) As String
        Dim template As DataSet = pdl.getAssetTemplate("BELMEMEX", "1", "1", "")
        Dim nameplate As New Dictionary(Of Integer, Double) From {{98, 460.0}, {96, 50.0}, {115, 62.5}, {123, 1780.0}}
        For Each field As DataRow In template.Tables("asset_num_tmp").Rows
            If Not nameplate.ContainsKey(CInt(field("an_type_code"))) Then Continue For
            field("data_value") = nameplate(CInt(field("an_type_code")))
            field("asset_org_site") = SiteCode
        Next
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
        place("segment_uuid") = Guid.NewGuid.ToString.ToUpper
        place("gmt_installed") = "2024-01-01T00:00:00"
        place("lc_ordering_seq") = 1
        place("lc_status") = 1
        place("rstat_type_code") = 1
        template.Tables("asset_on_segment").Rows.Add(place)
        Dim keys As New DataSet
        pdl.createAsset(template, "", SiteCode, keys)
        Return keys.Tables("keys").Rows(0)("value").ToString
    End Function

    ''' <summary>The component with its data layer connected to this database and this motor selected (one asset).</summary>
    Public Function Component() As ReportComponent
        Dim report As New ReportComponent()
        report.MainWindow.Components("PDL") = DataLayer(report.MainWindow)
        report.Ref.setpdoRef(report.MainWindow.Components("PDL"))
        With report.MainWindow.activeSelection
            .NodeType = "asset"
            .setSingleSelectMode()
            .agent.agent_uuid = AgentUuid.ToString
            .agent.agent_org_site = SiteCode
            .asset.name = "Motor 1"
            .asset.asset_UUID = AssetUuid
            .asset.asset_org_site = SiteCode
            .asset.as_db_site = "BELMEMEX"
            .asset.as_db_id = 1
            .asset.as_type_code = 1
            .asset.belmemex_as_type_id = 1
            .asset.belmemex_as_type_name = "Induction Motor"
        End With
        Return report
    End Function

    Public Sub Exec(sql As String, ParamArray name_values() As Object)
        Using c As New SqlConnection(_server.ConnectionString(DatabaseName)), cmd As New SqlCommand(sql, c)
            For i = 0 To name_values.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(name_values(i)), name_values(i + 1))
            Next
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
    End Sub
End Class

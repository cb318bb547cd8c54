Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' A database on the SQL Server stand-in (schema 010_pjtConvert/db/MCEGold.sql) under the name the shipped
''' mcegold.dbc names, with one agent the test puts in as the program keeps agents (agent, belmemex_agent with
''' its password encoded as the data layer stores it, role, site), and the server's db_info (enterprise,
''' seats). The shipped mcegold.dbc (install/UI/Req/) is copied to a folder of its own with the stand-in's port.
''' </summary>
Public NotInheritable Class LoginDatabase
    Implements IDisposable

    Public Const AgentLogon As String = "Administrator"
    Public Const AgentPassword As String = "Stand1n-Pass"
    Public Const EnterpriseId As String = "1008"
    ''' <summary>The database version the program's utility\setup.isn names (016_UI/utility/setup.isn.xml).</summary>
    Public Const DBVersion As String = "1040.0.0"
    Public Const SiteCode As String = "000003F000000001"
    Public ReadOnly AgentUuid As Guid = Guid.NewGuid
    Public ReadOnly DbcFolder As String = Path.Combine(Path.GetTempPath(), "mcegold-login-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _server As New StandInFixture
    Private ReadOnly _database As String

    Public Sub New()
        Dim dbc = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(Path.Combine(ProgramFolder, "Req", "mcegold.dbc"))
        _database = dbc.Tables("connectionstring").Rows(0)("database").ToString
        _server.CreateDatabaseWithSchema(_database)
        dbc.Tables("connectionstring").Rows(0)("port") = _server.Port
        Directory.CreateDirectory(DbcFolder)
        Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml, Path.Combine(DbcFolder, "mcegold.dbc"))

        Using c As New SqlConnection(_server.ConnectionString(_database)), cmd As New SqlCommand(
            "update db_info set data_value = @info, acm_data_value = '' where version_id = 1040;" &
            "insert into agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, @logon, '0000000000000000', 1, 3, @site, 1, 1);" &
            "insert into belmemex_agent (agent_uuid, logon, rstat_type_code, password, agent_creation_orig, status) values (@uuid, @logon, 1, @password, '1', 1);" &
            "insert into agent_role (ag_role_type_code, agent_uuid, ag_role_db_site, ag_role_db_id, org_agent_site) values (1, @uuid, @site, 0, @site);" &
            "insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code) values (@site, 'Plant', 'Plant', @site, 1, 2, 1);" &
            "insert into agent_on_site (agent_uuid, site_code, org_agent_site, lc_status, rstat_type_code) values (@uuid, @site, @site, 1, 1)", c)
            ' The server's settings: its enterprise, seats, and the subscription the login checks (built here, as the check would find it).
            cmd.Parameters.AddWithValue("@info", Encoded($"<db_info><enterprise><id>{EnterpriseId}</id></enterprise><seats><licensed>5</licensed></seats>" &
                $"<on_prem_subscription_date_range><end_date>{Date.Today.AddDays(100):dd/MM/yyyy}</end_date></on_prem_subscription_date_range></db_info>"))
            cmd.Parameters.AddWithValue("@site", SiteCode)
            cmd.Parameters.AddWithValue("@uuid", AgentUuid)
            cmd.Parameters.AddWithValue("@logon", AgentLogon)
            cmd.Parameters.AddWithValue("@password", Encoded(AgentPassword))
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A value as the data layer keeps its encoded image columns (password, data_value): the encoded bytes.</summary>
    Private Shared Function Encoded(value As String) As Byte()
        Dim bytes() As Byte = Nothing
        Global.belmemex.util.General.WriteEncodedXMLFile(value, bytes)
        Return bytes
    End Function

    ''' <summary>One value read from the test's database; the SQL's values as parameters, given as name, value, name, value, ...</summary>
    Public Function Scalar(sql As String, ParamArray name_values() As Object) As Object
        Using c As New SqlConnection(_server.ConnectionString(_database)), cmd As New SqlCommand(sql, c)
            For i = 0 To name_values.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(name_values(i)), name_values(i + 1))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Try
            Directory.Delete(DbcFolder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class

Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' A database on the SQL Server stand-in (schema 010_pjtConvert/db/MCEGold.sql) under the name the shipped
''' mcegold.dbc names, with its site, the administrator that pjtConvert's Newdb writes (its own step, from
''' install/Utility/pjtConvert.exe) and his password, encoded as the data layer stores it, and the server's db_info
''' (enterprise, seats). The shipped mcegold.dbc (install/UI/Req/) is copied to a folder of its own with the stand-in's port.
''' </summary>
Public NotInheritable Class LoginDatabase
    Implements IDisposable

    Public Const AgentLogon As String = "Administrator"
    Public Const AgentPassword As String = "Stand1n-Pass"
    Public Const EnterpriseId As String = "1008"
    ''' <summary>The database version the program's utility\setup.isn names (016_UI/utility/setup.isn.xml).</summary>
    Public Const DBVersion As String = "1040.0.0"
    Public Const SiteCode As String = "000003F000000001"
    Public ReadOnly AgentUuid As Guid
    Public ReadOnly DbcFolder As String = Path.Combine(Path.GetTempPath(), "mcegold-login-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly _server As New StandInFixture
    Private ReadOnly _database As String

    ''' <summary>as_newdb_left_it: the administrator's password left as Newdb wrote it (none).</summary>
    Public Sub New(Optional as_newdb_left_it As Boolean = False)
        Dim dbc = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(Path.Combine(ProgramFolder, "Req", "mcegold.dbc"))
        _database = dbc.Tables("connectionstring").Rows(0)("database").ToString
        _server.CreateDatabaseWithSchema(_database)
        dbc.Tables("connectionstring").Rows(0)("port") = _server.Port
        Directory.CreateDirectory(DbcFolder)
        Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(dbc.GetXml, Path.Combine(DbcFolder, "mcegold.dbc"))

        Using c As New SqlConnection(_server.ConnectionString(_database)), cmd As New SqlCommand(
            "update db_info set data_value = @info, acm_data_value = '' where version_id = 1040;" &
            "insert into site (site_code, name, user_tag_ident, st_db_site, st_db_id, st_type_code, rstat_type_code) values (@site, 'Plant', 'Plant', @site, 1, 2, 1)", c)
            ' The server's settings: its enterprise, seats, and the subscription the login checks (built here, as the check would find it).
            cmd.Parameters.AddWithValue("@info", Encoded($"<db_info><enterprise><id>{EnterpriseId}</id></enterprise><seats><licensed>5</licensed></seats>" &
                $"<on_prem_subscription_date_range><end_date>{Date.Today.AddDays(100):dd/MM/yyyy}</end_date></on_prem_subscription_date_range></db_info>"))
            cmd.Parameters.AddWithValue("@site", SiteCode)
            c.Open()
            cmd.ExecuteNonQuery()
            Dim args As Object() = {c, SiteCode, "1", CShort(0), ""}
            Dim newdb = Assembly.LoadFrom(Path.Combine(ProgramFolder, "..", "Utility", "pjtConvert.exe")).GetType("pjtConvert.clsconvert")
            Assert.True(CBool(newdb.GetMethod("InsertAdminUser").Invoke(Nothing, args)), CStr(args(4)))
        End Using
        AgentUuid = CType(Scalar("select agent_uuid from belmemex_agent where logon = @logon", "@logon", AgentLogon), Guid)
        If Not as_newdb_left_it Then Scalar("update belmemex_agent set password = @password where agent_uuid = @uuid", "@password", Encoded(AgentPassword), "@uuid", AgentUuid)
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

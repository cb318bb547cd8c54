Imports System.Data.SqlClient
Imports System.Reflection
Imports SqlServerStandIn
Imports UI.belmemex.ui

''' <summary>
''' The main program as it stands once its licence check has passed, with its data layer logged in to a
''' database of the SQL Server stand-in (the schema of 010_pjtConvert/db/MCEGold.sql). The main window is
''' built without its constructor (which runs the check and ends without a licence), then the program's own
''' steps follow: its registry file loads the components (component "2" and the board "EmaxRun" among them),
''' the licence, modules and EMAX licence rows the check would have given are built here, and the data layer
''' gets the connection token the login would hand it.
''' </summary>
Public NotInheritable Class ProgramBehindTheCheck
    Implements IDisposable

    Public Shared ReadOnly ProgramFolder As String = ProgramComponents.ProgramBin

    Public Const DatabaseName As String = "emax_tests"
    Public Const SiteCode As String = "000003F000000001"
    Public ReadOnly Form As MainForm
    Private ReadOnly _server As New StandInFixture

    Public Sub New()
        _server.CreateDatabaseWithSchema(DatabaseName)
        Exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", "@site", SiteCode)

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

        ' The registry file and the component loading, as the constructor does them before the check.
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
        SetField(Form, "_openformdata", New OpenFormData(Form))

        ' What the licence check gives: network desktop allowed, every module activated, and the EMAX
        ' licence rows (a P-series EMAX, emax.Modular 0, of board type 214).
        Dim dss As New DataSet
        dss.Tables.Add("appmode").Columns.Add("mode")
        dss.Tables("appmode").Rows.Add(CInt(Global.belmemex.util.AppMode.NetworkDesktop))
        SetField(Form, "_licensing", New Global.belmemex.util.Licensing(dss))
        Dim modules = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.UI.MakComponent)), Global.UI.MakComponent)
        Dim access As New DataSet
        Dim table = access.Tables.Add("component")
        table.Columns.Add("id")
        table.Columns.Add("name")
        table.Columns.Add("enable", GetType(Integer))
        SetField(modules, "_componentAccessDS", access)
        SetField(Form, "_makComponent", modules)
        Form.activeSelection.appMode = Global.belmemex.util.AppMode.NetworkDesktop
        SetField(Form, "_appmode", Global.belmemex.util.AppMode.NetworkDesktop)
        Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 0)
        Form.activeSelection.AppSecurity = ProgramComponents.OneRow("emax", "BoardType", 214)
        Form.activeSelection.isPractice = CByte(0)

        ' What the login gives: the agent and the data layer's connection to the database.
        Form.activeSelection.agent.agent_uuid = Guid.NewGuid.ToString
        Form.activeSelection.agent.agent_org_site = SiteCode
        Form.activeSelection.site.site_code = SiteCode
        ' The program's step after the login that hands its data layer the signed-in agent (this mode has no local one).
        Invoke(Form, "InitializeLocalPdo", Global.belmemex.util.AppMode.NetworkDesktop, Nothing)
        Pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder,
                            New Global.belmemex.util.ConnectionToken(Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                                                                     False, CStr(_server.Port), "", Global.belmemex.util.ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15))
    End Sub

    Public ReadOnly Property Pdl As Object
        Get
            Return Form.getComponentRef("PDL")
        End Get
    End Property

    Public ReadOnly Property Emax As Object
        Get
            Return Form.getComponentRef("2")
        End Get
    End Property

    ''' <summary>A new asset on the site, made through the data layer as the add-asset window makes it; its UUID.</summary>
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
        Dim keys As New DataSet
        Pdl.createAsset(template, "", SiteCode, keys)
        Return keys.Tables("keys").Rows(0)("value").ToString
    End Function

    ''' <summary>The asset's measurement locations, one for each location the reference tables give a test of its motor section.</summary>
    Public Sub AddMeasurementLocations(asset_uuid As String)
        Dim locations As New DataTable
        Using c As New SqlConnection(_server.ConnectionString(DatabaseName)), a As New SqlDataAdapter("select distinct m.belmemex_mloc_id, m.ml_db_site, m.ml_db_id, m.ml_type_code from ref_belmemex_test_mloc t inner join ref_belmemex_meas_loc m on t.belmemex_mloc_id = m.belmemex_mloc_id", c)
            a.Fill(locations)
        End Using
        For Each l As DataRow In locations.Rows
            Exec("insert into meas_location (UUID, lc_belmemex_mloc_id, meas_loc_site, asset_UUID, lc_belmemex_as_sect_id, ml_db_site, ml_db_id, ml_type_code, asset_org_site, rstat_type_code) values (@uuid, @mloc, @site, @asset, 1, @ml_site, @ml_id, @ml_type, @site, 1)",
                 "@uuid", Guid.NewGuid, "@mloc", l("belmemex_mloc_id"), "@site", SiteCode, "@asset", New Guid(asset_uuid), "@ml_site", l("ml_db_site"), "@ml_id", l("ml_db_id"), "@ml_type", l("ml_type_code"))
        Next
    End Sub

    Public Function Scalar(sql As String, ParamArray name_values() As Object) As Object
        Using c As New SqlConnection(_server.ConnectionString(DatabaseName)), cmd As New SqlCommand(sql, c)
            For i = 0 To name_values.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(name_values(i)), name_values(i + 1))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Exec(sql As String, ParamArray name_values() As Object)
        Scalar(sql, name_values)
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
        _server.Dispose()
    End Sub
End Class

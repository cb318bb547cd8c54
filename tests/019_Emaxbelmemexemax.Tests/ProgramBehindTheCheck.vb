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
    Inherits ProgramFixture

    Public Const DatabaseName As String = "emax_tests"
    Public Const SiteCode As String = "000003F000000001"
    ''' <summary>The site's folder the assets stand on, as the add-folder window saves it.</summary>
    Public ReadOnly Folder As String = Guid.NewGuid.ToString

    Public Sub New()
        MyBase.New()
        _server.CreateDatabaseWithSchema(DatabaseName)
        Exec("insert into site (site_code, user_tag_ident, rstat_type_code) values (@site, 'Plant', 1)", "@site", SiteCode)
        Exec("insert into segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) values (@uuid, 'BELMEMEX', 0, 1, 'Line 1', 'Line 1', 1, 0);" &
             "insert into segment_on_site (site_code, segment_UUID, rstat_type_code) values (@site, @uuid, 1)", "@uuid", Folder, "@site", SiteCode)

        ' The program's steps before and after the check (BehindTheCheck, linked from the main program's tests).
        LoadComponents(Form, verify_paths:=False)
        SetField(Form, "_openformdata", New OpenFormData(Form))

        ' What the licence check gives: network desktop allowed, every module activated, and the EMAX
        ' licence rows (a P-series EMAX, emax.Modular 0, of board type 214).
        PassCheck(Form, Global.belmemex.util.AppMode.NetworkDesktop)
        Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 0)
        Form.activeSelection.AppSecurity = ProgramComponents.OneRow("emax", "BoardType", 214)
        Form.activeSelection.isPractice = CByte(0)

        ' What the login gives: the agent and the data layer's connection to the database.
        Form.activeSelection.agent.agent_uuid = Guid.NewGuid.ToString
        Form.activeSelection.agent.agent_org_site = SiteCode
        Form.activeSelection.site.site_code = SiteCode
        ' The program's step after the login that hands its data layer the signed-in agent (this mode has no local one).
        Invoke(Form, "InitializeLocalPdo", Global.belmemex.util.AppMode.NetworkDesktop, Nothing)
        Pdl.inititializePDO(Global.belmemex.util.AppMode.NetworkDesktop, Nothing, Nothing, ProgramFolder, StandInToken(_server, DatabaseName))
    End Sub

    Public ReadOnly Property Emax As Object
        Get
            Return Form.getComponentRef("2")
        End Get
    End Property

    ''' <summary>A new asset on the site's folder, made through the data layer as the add-asset window makes it (with its own alert/alarm limits); its UUID.</summary>
    Public Function NewAsset(name As String) As String
        Return NewAssetThroughPdl(Pdl, name, SiteCode, Folder, limits:=True)
    End Function

    ''' <summary>
    ''' A value typed in the asset's Nameplate tab and saved (asset_num_data): the row of its field, which the asset got from
    ''' its type's template when it was made, by the field's type code (the schema's motor nameplate: 96 HP, 98 volts, 115
    ''' full-load amps, 123 speed, 4 line frequency).
    ''' </summary>
    Public Sub AddNameplateValue(asset_uuid As String, an_type_code As Integer, value As Double)
        Exec("update asset_num_data set data_value = @value, asset_org_site = @site where asset_UUID = @asset and an_type_code = @code",
             "@asset", New Guid(asset_uuid), "@code", an_type_code, "@site", SiteCode, "@value", value)
    End Sub

    Public Function Scalar(sql As String, ParamArray name_values() As Object) As Object
        Return StandInScalar(_server, DatabaseName, sql, name_values)
    End Function

    Public Sub Exec(sql As String, ParamArray name_values() As Object)
        Scalar(sql, name_values)
    End Sub

    ''' <summary>The windows the test left open closed, as the program's exit closes them, so that the next test finds only its own.</summary>
    Public Overrides Sub Dispose()
        CloseProgram(Form)
        MyBase.Dispose()
    End Sub
End Class

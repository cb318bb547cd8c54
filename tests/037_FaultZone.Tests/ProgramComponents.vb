Imports SqlServerStandIn

''' <summary>
''' The program as far as the fault zones need it, over the SQL Server stand-in: a database with the
''' schema of 010_pjtConvert/db/MCEGold.sql, and the components loaded from install/UI/ as 016's
''' ComponentInitialization loads them (Assembly.LoadFrom + CreateInstance; "PDL" first, given the
''' connection token the login hands it; the others get setUiRef, setpdoRef, setReportRef, setLocation).
''' This class plays the main window handed to them (getComponentRef).
''' </summary>
Public NotInheritable Class ProgramComponents
    Implements IDisposable

    Private Const DatabaseName As String = "faultzone_tests"
    Private ReadOnly _server As New StandInFixture
    Private ReadOnly _components As New Dictionary(Of String, Object)

    Public Sub New()
        _server.CreateDatabaseWithSchema(DatabaseName)
        Dim bin As String = Path.Combine(_server.Root, "install", "UI")
        For Each row In {({"PDL", "PDL.belmemex.pdl.PDL", "PDL.dll"}),
                         ({"Alert Alarm", "AlertAlarm.belmemex.alertalarm.AlertAlarm", "AlertAlarm.dll"}),
                         ({"CalcFaultZone", "FaultZone.belmemex.calcfaultzone.CalcFaultZone", "FaultZone.dll"})}
            _components.Add(row(0), Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(bin, row(2))).GetType(row(1), True)))
        Next
        Dim pdl As Object = _components("PDL")
        pdl.setLocation = bin
        pdl.inititializePDO(, , , bin)
        pdl.inititializePDO(AppMode.NetworkDesktop, Nothing, Nothing, bin,
                            New ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                                                False, CStr(_server.Port), "", ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15))
        For Each name In {"Alert Alarm", "CalcFaultZone"}
            Dim component As Object = _components(name)
            component.setUiRef(Me)
            component.setpdoRef(pdl)
            component.setReportRef = getComponentRef("Report")
            component.setLocation = bin
        Next
    End Sub

    Public Function getComponentRef(ByVal name As String) As Object
        Dim component As Object = Nothing
        _components.TryGetValue(name, component)
        Return component
    End Function

    ''' <summary>Runs SQL on the test database (the test's own rows); values are bound as @p0, @p1 ...</summary>
    Public Sub Exec(ByVal sql As String, ParamArray values As Object())
        Using c As New Data.SqlClient.SqlConnection(_server.ConnectionString(DatabaseName)), cmd As New Data.SqlClient.SqlCommand(sql, c)
            For i As Integer = 0 To values.Length - 1
                If sql.Contains("@p" & i) Then cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
    End Sub
End Class

Imports belmemex.util
Imports SqlServerStandIn

''' <summary>
''' The "Alert Alarm" component and the data layer loaded from bin/ as the main program loads them, the
''' data layer logged in to the SQL Server stand-in: a reading with a status code is labelled from the
''' code lists the component reads through the data layer (getMlocExceptionList, getMlocOverRangeList,
''' getMlocTextList) when nobody handed them over.
''' </summary>
Public Class StatusCodeListTests
    Implements IDisposable

    Private Const DatabaseName As String = "alert_alarm_tests"
    Private ReadOnly _server As New StandInFixture

    Public Sub New()
        _server.CreateDatabaseWithSchema(DatabaseName)
    End Sub

    <Fact>
    Public Sub StatusCodeReadingIsLabelledFromTheDatabaseLists()
        ' The code lists are the schema's: status 1 of a reading stopped by the user, the PI's over-range (id 1).
        Dim program As New ProgramComponents(
            {"PDL", "PDL.belmemex.pdl.PDL", "PDL.dll"},
            {"Alert Alarm", "AlertAlarm.belmemex.alertalarm.AlertAlarm", "AlertAlarm.dll"})
        ' What the login hands the data layer: application mode and the SQL connection token.
        program.getComponentRef("PDL").inititializePDO(AppMode.NetworkDesktop, Nothing, Nothing, ProgramComponents.ProgramBin,
            New ConnectionToken(ConnectionToken.connectionType.SQL_Authentication, "sa", StandInFixture.Password, "127.0.0.1", DatabaseName,
                                False, CStr(_server.Port), "", ConnectionToken.security_mode.None, Nothing, Nothing, 0, 15))
        Dim aa As Object = program.getComponentRef("Alert Alarm")

        Dim batch As DataSet = aa.getCalcAATemplate()
        Dim exception_row As DataRow = batch.Tables("AABatchData").NewRow
        exception_row("belmemex_mloc_id") = 50
        exception_row("belmemex_as_sect_id") = "1"
        exception_row("data_value") = "1"
        exception_row("data_status") = "1"
        batch.Tables("AABatchData").Rows.Add(exception_row)
        Dim over_range As DataRow = batch.Tables("AABatchData").NewRow
        over_range("belmemex_mloc_id") = 50
        over_range("belmemex_as_sect_id") = "1"
        over_range("data_value") = "1"
        over_range("data_status") = "2"
        batch.Tables("AABatchData").Rows.Add(over_range)
        Dim settings As New DataSet
        With settings.Tables.Add("asset_aa_mlocs")
            .Columns.Add("belmemex_mloc_id", GetType(Integer))
            .Columns.Add("calc_type", GetType(Integer))
            .Columns.Add("value", GetType(String))
            .Columns.Add("severity_rank", GetType(Integer))
            .Columns.Add("lc_color_code", GetType(String))
            .Rows.Add(50, 1, "1", 10, "255,0,0")
        End With

        aa.calcAABatch(batch, settings)

        Assert.Equal("User Cancelled", exception_row("display_label"))
        Assert.True(exception_row.IsNull("severity_rank"))
        Assert.StartsWith(">", CStr(over_range("display_label")))
        Assert.Equal("255,255,255", over_range("display_color"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
    End Sub
End Class

''' <summary>
''' The database version as 016 MainForm keeps it after a delta update: getdbVersion, the new
''' db_version set in the row, editdbVersion (update definition update_db_version), and the stored
''' row read back.
''' </summary>
<Collection("pdl")>
Public Class DatabaseVersionTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub NewDatabaseVersionIsStoredAfterAnUpdate()
        Dim pdl As Object = _f.Pdl
        _f.Exec("UPDATE db_info SET db_version = '1039.0.0', data_name = 'DBVERSION' WHERE version_id = 1040")

        Dim version_set As DataSet = pdl.getdbVersion()
        Assert.Equal("1039.0.0", version_set.Tables(0).Rows(0)("db_version"))
        version_set.Tables(0).Rows(0)("db_version") = "1040.0.0"
        Assert.True(pdl.editdbVersion(version_set))

        Assert.Equal("1040.0.0", _f.Scalar("SELECT db_version FROM db_info WHERE version_id = 1040"))
        Assert.Equal("1040.0.0", CType(pdl.getdbVersion(), DataSet).Tables(0).Rows(0)("db_version"))
    End Sub
End Class

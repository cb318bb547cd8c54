''' <summary>
''' Checks that several AppMode names share one number and that Licensing reads its mode, allowed
''' modes, serial number and lockout asset types from a licence DataSet built in memory.
''' </summary>
Public Class AppModeAndLicensingTests

    ''' <summary>
    ''' One appmode row is added for each number given, beside a fixed serial "00123" and lockout
    ''' asset type "7".
    ''' </summary>
    Private Shared Function Licence(ParamArray modes() As Integer) As DataSet
        Dim ds As New DataSet
        Dim table = ds.Tables.Add("appmode")
        table.Columns.Add("mode")
        For Each mode In modes
            table.Rows.Add(mode)
        Next
        ds.Tables.Add("serial").Columns.Add("number")
        ds.Tables("serial").Rows.Add("00123")
        ds.Tables.Add("lockout_asset_type").Columns.Add("belmemex_as_type_id")
        ds.Tables("lockout_asset_type").Rows.Add("7")
        Return ds
    End Function

    <Fact>
    Public Sub ModeNamesShareTheLicenceNumbers()
        Assert.Equal(1, CInt(AppMode.StandAlone))
        Assert.Equal(AppMode.Technician, CType(2, AppMode))
        ' Aliases compare equal because they share the same number.
        Assert.Equal(AppMode.FieldTesterLocal, AppMode.Analyst)
        Assert.Equal(4S, Convert.ToInt16(AppMode.NetworkDesktop))
        Assert.Equal(AppMode.Workstation, AppMode.StationaryTester)
    End Sub

    <Fact>
    Public Sub LicenceDatasetGivesModeAndLockouts()
        ' With modes 2 and 3, AppMode is FieldTesterNetwork, FieldTesterLocal is allowed too and
        ' StandAlone (1) is not.
        Dim field = New Licensing(Licence(2, 3))
        Assert.Equal(AppMode.FieldTesterNetwork, field.AppMode)
        Assert.True(field.AppModeIsAllowed(AppMode.FieldTesterLocal))
        Assert.False(field.AppModeIsAllowed(AppMode.StandAlone))
        Assert.Equal("00123", field.SerialNumber)
        Assert.True(field.checkLockoutAssetType("7"))
        Assert.False(field.checkLockoutAssetType("8"))

        ' A stationary-tester licence comes first when the file names several modes.
        Assert.Equal(AppMode.Workstation, New Licensing(Licence(4, 6)).AppMode)
        ' A DataSet with no appmode table gives NONE rather than failing.
        Assert.Equal(AppMode.NONE, New Licensing(New DataSet).AppMode)
    End Sub

End Class

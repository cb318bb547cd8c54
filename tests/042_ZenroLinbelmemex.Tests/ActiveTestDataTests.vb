''' <summary>
''' ActiveTestData loads an Emax test's values from the test-data dataset by measurement-location
''' type id, the ids the Emax save code writes them under.
''' </summary>
Public Class ActiveTestDataTests

    Private Shared Function NewTestData() As DataSet
        Dim ds As New DataSet()
        For Each name In {"q_belmemex_test_event_num_data", "q_belmemex_test_scalar_data"}
            Dim t = ds.Tables.Add(name)
            t.Columns.Add("belmemex_mloc_type_id", GetType(Integer))
            t.Columns.Add("data_value", GetType(Double))
            t.Columns.Add("lc_status", GetType(Integer))
        Next
        Return ds
    End Function

    <Fact>
    Public Sub PowerSettingsComeBackFromTheIdsTheyWereSavedUnder()
        Dim ds = NewTestData()
        Dim events = ds.Tables("q_belmemex_test_event_num_data")
        ' Ids and fields as 019's SavePowerData writes them.
        events.Rows.Add(97, 14.4, 0)   ' PotentialTransformer
        events.Rows.Add(93, 200, 0)    ' CurrentTransformer
        events.Rows.Add(94, 1.5, 0)    ' CurrentScaleFactorA
        events.Rows.Add(45, 8192, 0)   ' SampNum
        events.Rows.Add(58, 5000, 0)   ' SampFreq
        events.Rows.Add(101, 1, 0)     ' PhaseRotationSeq

        Dim atd As New ActiveTestData()
        atd.com.m_TestDataDataSet = ds
        Assert.True(atd.power.GetEventNumData(atd))

        Assert.Equal(14.4, CDbl(atd.power.PotentialTransformer), 3)
        Assert.Equal(200.0, CDbl(atd.power.CurrentTransformer), 3)
        Assert.Equal(1.5, CDbl(atd.power.CurrentScaleFactorA), 3)
        Assert.Equal(8192.0, CDbl(atd.power.SampNum), 3)
        Assert.Equal(5000.0, CDbl(atd.power.SampFreq), 3)
        Assert.Equal(1.0, CDbl(atd.power.PhaseRotationSeq), 3)
    End Sub

    <Fact>
    Public Sub RetrieverReportsMissingValuesAndStatus()
        Dim ds = NewTestData()
        ds.Tables("q_belmemex_test_scalar_data").Rows.Add(64, 1785.5, 3)
        Dim r As New DatasetValueRetriever(ds)

        Dim speed As Double = -1
        Assert.True(r.GetScalarNumData(64, speed))
        Assert.Equal(1785.5, speed)
        Dim status As Integer
        Assert.True(r.GetLCStatus(64, status))
        Assert.Equal(3, status)

        ' No row: False, and the caller's value stays.
        Dim other As Double = -1
        Assert.False(r.GetScalarNumData(65, other))
        Assert.Equal(-1.0, other)
        ' A value too big for the Short overload fails rather than wrapping.
        ds.Tables("q_belmemex_test_scalar_data").Rows.Add(66, 40000, 0)
        Dim small As Short
        Assert.Throws(Of OverflowException)(Function() r.GetScalarNumData(66, small))
    End Sub

End Class

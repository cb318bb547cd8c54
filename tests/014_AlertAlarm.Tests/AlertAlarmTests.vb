''' <summary>
''' The "Alert Alarm" component, loaded from install/UI/ as the main program loads it, rating batches and
''' looking up status codes. The code lists are handed over beforehand, as the summary report does.
''' </summary>
Public Class AlertAlarmTests
    Private Const WHITE As String = "255,255,255"
    Private Const BLUE As String = "0,128,255"
    Private Const YELLOW As String = "255,255,0"
    Private Const ORANGE As String = "255,128,0"
    Private Const RED As String = "255,0,0"

    Private ReadOnly _aa As Object

    Public Sub New()
        Dim program As New ProgramComponents(
            {"PDL", "PDL.belmemex.pdl.PDL", "PDL.dll"},
            {"Alert Alarm", "AlertAlarm.belmemex.alertalarm.AlertAlarm", "AlertAlarm.dll"})
        _aa = program.getComponentRef("Alert Alarm")
        _aa.setExceptionDataSet = Table("belmemex_exc_id|display", "7|Motor Off")
        _aa.setOverRangeDataSet = Table("belmemex_mloc_ovr_id|display|display_color|plot_value|ovr_value", "3|> Range|" & ORANGE & "|9999|1E6")
        _aa.setTextDataSet = Table("belmemex_test_text_id|display|display_color", "1|Pass|", "2|Fail|" & RED)
    End Sub

    ''' <summary>A one-table dataset of String columns from "a|b|c" lines.</summary>
    Private Shared Function Table(columns As String, ParamArray rows As String()) As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("list")
        For Each name In columns.Split("|"c)
            t.Columns.Add(name)
        Next
        For Each row In rows
            t.Rows.Add(row.Split("|"c))
        Next
        Return ds
    End Function

    ''' <summary>Per-location rules: belmemex_mloc_id, calc_type, value, severity_rank, lc_color_code.</summary>
    Private Shared Function Rules(ParamArray rows As Object()()) As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("asset_aa_mlocs")
        t.Columns.Add("belmemex_mloc_id", GetType(Integer))
        t.Columns.Add("calc_type", GetType(Integer))
        t.Columns.Add("value", GetType(String))
        t.Columns.Add("severity_rank", GetType(Integer))
        t.Columns.Add("lc_color_code", GetType(String))
        For Each row In rows
            t.Rows.Add(row)
        Next
        Return ds
    End Function

    Private Function Batch() As DataSet
        Return CType(_aa.getCalcAATemplate(), DataSet)
    End Function

    Private Shared Function AddReading(batch As DataSet, mloc_id As Integer, value As String, Optional status As String = "0", Optional baseline As String = Nothing, Optional sect_id As String = "1") As DataRow
        Dim row As DataRow = batch.Tables("AABatchData").NewRow
        row("belmemex_mloc_id") = mloc_id
        row("belmemex_as_sect_id") = sect_id
        row("data_value") = value
        row("data_status") = status
        If baseline IsNot Nothing Then
            row("baseline_value") = baseline
            row("baseline_status") = "0"
        End If
        batch.Tables("AABatchData").Rows.Add(row)
        Return row
    End Function

    Private Shared Sub AssertRated(row As DataRow, rank As String, color As String)
        Assert.Equal(rank, row("severity_rank").ToString)
        Assert.Equal(color, row("display_color").ToString)
    End Sub

    <Fact>
    Public Sub AbsoluteRulesGiveTheHighestTrippedRankAndItsColour()
        Dim settings = Rules({10, 1, "50", 5, YELLOW}, {10, 5, "80", 10, RED}, {20, 6, "10", 10, RED})
        Dim ds = Batch()
        Dim over_alert = AddReading(ds, 10, "60")
        Dim over_alarm = AddReading(ds, 10, "90")
        Dim at_limit = AddReading(ds, 10, "50")
        Dim under_alarm = AddReading(ds, 20, "5")

        _aa.calcAABatch(ds, settings)

        AssertRated(over_alert, "5", YELLOW)
        AssertRated(over_alarm, "10", RED)
        AssertRated(at_limit, "0", WHITE)
        AssertRated(under_alarm, "10", RED)
    End Sub

    <Fact>
    Public Sub PercentOfBaselineWinsOnlyWhenItRanksHigher()
        Dim settings = Rules({30, 1, "50", 1, BLUE}, {30, 3, "10", 5, YELLOW}, {30, 8, "15", 10, RED},
                             {31, 1, "50", 5, YELLOW}, {31, 3, "10", 5, ORANGE})
        Dim ds = Batch()
        Dim rise_20 = AddReading(ds, 30, "60", baseline:="50")
        Dim rise_4 = AddReading(ds, 30, "52", baseline:="50")
        Dim drop_20 = AddReading(ds, 30, "40", baseline:="50")
        Dim tie = AddReading(ds, 31, "60", baseline:="50")

        _aa.calcAABatch(ds, settings)

        AssertRated(rise_20, "5", YELLOW)   ' absolute 1, +20 % gives 5
        AssertRated(rise_4, "1", BLUE)      ' +4 % trips nothing: the absolute result stays
        AssertRated(drop_20, "10", RED)     ' a 20 % drop trips the below-baseline alarm at 15 %
        AssertRated(tie, "5", YELLOW)       ' equal ranks keep the absolute colour
        Assert.Equal("0", rise_20("baseline_severity_rank").ToString)
    End Sub

    <Fact>
    Public Sub ABaselineOfZeroTripsNoPercentRule()
        Dim settings = Rules({32, 1, "50", 1, BLUE}, {32, 3, "10", 10, RED})
        Dim ds = Batch()
        Dim reading = AddReading(ds, 32, "60", baseline:="0")
        _aa.calcAABatch(ds, settings)
        AssertRated(reading, "1", BLUE)
        _aa.CalculateBaseline(settings, 32L, "0", reading)
        AssertRated(reading, "1", BLUE)
    End Sub

    <Fact>
    Public Sub GlobalRulesTakeTheAssetsValuesAndCanBeLimitedToOneSection()
        Dim global_rules As New DataSet
        Dim g As DataTable = global_rules.Tables.Add("q_belmemex_aa_mlocs")
        For Each name In {"belmemex_mloc_id", "calc_type", "severity_rank", "lc_color_code", "belmemex_as_sect_id"}
            g.Columns.Add(name)
        Next
        g.Rows.Add("40", "1", "5", YELLOW, "1")
        g.Rows.Add("40", "5", "10", RED, "1")
        g.Rows.Add("40", "3", "10", RED, "1")     ' no asset value: never tested
        g.Rows.Add("41", "1", "5", YELLOW, "2")
        Dim asset_values = Table("calc_type_id|belmemex_mloc_id|value", "1|40|50", "5|40|100", "1|41|10")

        Dim ds = Batch()
        Dim sect1 = AddReading(ds, 40, "70", baseline:="10", sect_id:="1")
        Dim sect2 = AddReading(ds, 41, "20", sect_id:="2")
        _aa.calcAABatch(ds, asset_values, global_rules)
        AssertRated(sect1, "5", YELLOW)
        AssertRated(sect2, "5", YELLOW)

        ds = Batch()
        sect1 = AddReading(ds, 40, "70", sect_id:="1")
        sect2 = AddReading(ds, 41, "20", sect_id:="2")
        _aa.calcAABatch(ds, asset_values, global_rules, "2")
        Assert.True(sect1.IsNull("severity_rank"))
        AssertRated(sect2, "5", YELLOW)
    End Sub

    <Fact>
    Public Sub AnAdditionalLocationMatchesOnlyAWholeItemOfTheRulesList()
        Dim global_rules As New DataSet
        Dim g As DataTable = global_rules.Tables.Add("q_belmemex_aa_mlocs_by_belmemex_global")
        For Each name In {"belmemex_mloc_id", "calc_type", "severity_rank", "lc_color_code", "additional_belmemex_mloc_id"}
            g.Columns.Add(name)
        Next
        g.Rows.Add("6029", "1", "5", YELLOW, "4029,5029")
        Dim asset_values = Table("calc_type_id|belmemex_mloc_id|value", "1|6029|10")

        Dim ds = Batch()
        Dim listed = AddReading(ds, 5029, "20")
        Dim inside_an_item = AddReading(ds, 29, "20")
        _aa.CalaTestHistoryAAByMloc(listed, asset_values, 5029L, global_rules)
        _aa.CalaTestHistoryAAByMloc(inside_an_item, asset_values, 29L, global_rules)
        AssertRated(listed, "5", YELLOW)
        Assert.True(inside_an_item.IsNull("severity_rank"))
    End Sub

    <Fact>
    Public Sub StatusCodesGiveLabelsInsteadOfRanks()
        Dim settings = Rules({50, 1, "1", 10, RED})
        Dim ds = Batch()
        Dim exception_row = AddReading(ds, 50, "7", status:="1")
        Dim unknown_exception = AddReading(ds, 50, "8", status:="1")
        Dim over_range = AddReading(ds, 50, "3", status:="2")
        Dim baseline_exception = AddReading(ds, 50, "5", baseline:="7")
        baseline_exception("baseline_status") = "1"

        _aa.calcAABatch(ds, settings)

        Assert.Equal("Motor Off", exception_row("display_label"))
        Assert.True(exception_row.IsNull("severity_rank"))
        Assert.Equal("Exception", unknown_exception("display_label"))
        Assert.Equal("> Range", over_range("display_label"))
        Assert.Equal(ORANGE, over_range("display_color"))
        Assert.True(over_range.IsNull("severity_rank"))
        AssertRated(baseline_exception, "10", RED)
        Assert.Equal("Motor Off", baseline_exception("baseline_display_label"))
    End Sub

    <Fact>
    Public Sub LookupsTurnCodesIntoLabelsAndColours()
        Dim color As String = "1,2,3"
        Assert.Equal("Motor Off", _aa.lookupException("7", color))
        Assert.Equal(WHITE, color)
        color = "1,2,3"
        Assert.Equal("Exception", _aa.lookupException("99", color))
        Assert.Equal("1,2,3", color)

        Assert.Equal({"> Range", ORANGE, "1E6"}, CType(_aa.lookupOverange("3", 2), String()))
        Assert.Equal({"> Range", ORANGE, "9999"}, CType(_aa.lookupOverange("3", 2, True), String()))
        Assert.Equal({Nothing, Nothing, Nothing}, CType(_aa.lookupOverange("4", 2), String()))

        Assert.Equal("Pass", _aa.lookupText("1", color))
        Assert.Equal(WHITE, color)
        Assert.Equal("Fail", _aa.lookupText("2", color))
        Assert.Equal(RED, color)
        Assert.Equal("", _aa.lookupText("3", color))
        Assert.Equal(WHITE, color)
    End Sub
End Class

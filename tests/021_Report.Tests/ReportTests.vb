Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread

Public Class ReportTests

    ''' <summary>The labels the test screens put on their reports' header fields (88 callers read row 0).</summary>
    <Fact>
    Public Sub ReportLabelDefinitionsGiveTheHeaderAndScaleLabels()
        Dim report As New ReportComponent()
        Dim labels As DataSet = report.Ref.getReportLabelDef()
        Assert.NotNull(labels)
        Dim header As DataRow = labels.Tables("DataAnalysis_Header").Rows(0)
        For Each field In {"Title", "TestName", "TestDate", "AssetName", "AssetLocation", "Reporter", "CreatedDate"}
            Assert.False(String.IsNullOrEmpty(CStr(header(field))), field)
        Next
        Assert.Equal("Scale", CStr(labels.Tables("DataAnalysis_Report").Rows(0)("GraphScale")))
    End Sub

    ''' <summary>
    ''' A PI test report as the MCE test screen asks for it: its chart and grid become pictures in the report, the
    ''' header and values come from the data set, the preview opens and its document is written as a PDF.
    ''' </summary>
    <Fact>
    Public Sub TestReportFromAChartAndAGridIsPreviewedAndExportedToPdf()
        Dim report As New ReportComponent()
        Dim chart As New C1Chart() With {.Size = New Drawing.Size(400, 300)}
        Dim series As ChartDataSeries = chart.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
        series.X.CopyDataIn(New Double() {1, 2, 3, 4})
        series.Y.CopyDataIn(New Double() {1.2, 2.5, 3.1, 4.8})
        Dim grid As New FpSpread()
        grid.Sheets.Add(New SheetView())
        grid.ActiveSheet.RowCount = 2
        grid.ActiveSheet.ColumnCount = 2
        grid.ActiveSheet.SetValue(0, 0, "PI")
        grid.ActiveSheet.SetValue(0, 1, "4.8")

        Dim data As New DataSet()
        Dim info As DataTable = data.Tables.Add("ReportInfo")
        For Each column In {"Name", "Display_Name", "Value"}
            info.Columns.Add(column)
        Next
        info.Rows.Add("Title", "Title", "Polarization Index")
        info.Rows.Add("TestName", "Test Name", "PI")
        Dim values As DataTable = data.Tables.Add("ChartInfo")
        For Each column In {"Name", "Display_Name", "Value", "Display_EU_Type", "Color", "Color_isTransparent"}
            values.Columns.Add(column)
        Next
        values.Rows.Add("PI", "PI", "4.8", "", "FFFFFF", "True")
        data.Tables.Add("GraphInfo")

        Dim pdf As String = Path.Combine(Path.GetTempPath(), "021_pi_report.pdf")
        If File.Exists(pdf) Then File.Delete(pdf)
        Assert.True(CBool(report.Ref.showPIReport(chart, grid, data, True)))
        Dim preview As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType().Name = "FormReportPreview")
        Try
            Dim shown As Object = CallByName(preview, "Report", CallType.Get)
            Assert.True(shown.Document.Pages.Count > 0)
            shown.exportPDF(pdf)
        Finally
            preview.Close()
        End Try
        Dim bytes As Byte() = File.ReadAllBytes(pdf)
        Dim text As String = System.Text.Encoding.ASCII.GetString(bytes)
        Assert.StartsWith("%PDF", text)
        ' The chart's and the grid's pictures are in the page.
        Assert.True(System.Text.RegularExpressions.Regex.Matches(text, "/Subtype\s*/Image").Count >= 2)
    End Sub

    ''' <summary>
    ''' The history graph report as the test history's graph window asks for it (showHistoryGraphReport: the graph, the
    ''' nameplate grid, its header rows and the number of tests): the report is built from its designer and .resx (its style
    ''' sheet), the pictures and header are in the preview's document.
    ''' </summary>
    <Fact>
    Public Sub HistoryGraphReportShowsTheGraphAndItsHeader()
        Dim report As New ReportComponent()
        Dim chart As New C1Chart() With {.Size = New Drawing.Size(400, 300)}
        Dim series As ChartDataSeries = chart.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
        series.X.CopyDataIn(New Double() {1, 2})
        series.Y.CopyDataIn(New Double() {41.5, 43.25})
        Dim grid As New FpSpread()
        grid.Sheets.Add(New SheetView())
        grid.ActiveSheet.RowCount = 1
        grid.ActiveSheet.ColumnCount = 2
        grid.ActiveSheet.SetValue(0, 0, "Voltage")
        Dim data As New DataSet()
        data.Tables.Add("ReportInfo").Columns.AddRange({New DataColumn("Name"), New DataColumn("Display_Name"), New DataColumn("Value")})
        data.Tables("ReportInfo").Rows.Add("AssetName", "Asset", "Motor 7")
        data.Tables.Add("ChartInfo").Columns.AddRange({New DataColumn("Name"), New DataColumn("Value"), New DataColumn("Display_EU_Type"), New DataColumn("Color")})
        data.Tables.Add("GraphInfo").Columns.AddRange({New DataColumn("Name"), New DataColumn("Scale_Display_Name"), New DataColumn("Scale")})
        Dim html As String = Path.Combine(Path.GetTempPath(), "021_history_graph.html")
        Assert.True(CBool(report.Ref.showHistoryGraphReport(chart, grid, data, True, "2")))
        Dim preview As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType().Name = "FormReportPreview")
        Try
            CallByName(preview, "Report", CallType.Get).exportHTML(html)
        Finally
            preview.Close()
        End Try
        Dim page As String = File.ReadAllText(html)
        Assert.Contains("Motor 7", page)
        Assert.Contains("Number of test: 2", page)
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(page, "<img").Count)
    End Sub

    ''' <summary>Reports > Report Selection... with an asset selected opens the Report Selection window with its reports.</summary>
    <Fact>
    Public Sub ReportSelectionOpensFromTheMenuCommand()
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                Dim report As ReportComponent = New ReportComponent().WithDataLayer()
                report.MainWindow.activeSelection.NodeType = "asset"
                report.MainWindow.activeSelection.asset.name = "Motor 1"
                report.Ref.methodInterface("showreportselection", Nothing)
                Dim window As Form = report.MainWindow.Children.Single()
                Try
                    Assert.Equal("ReportSelection", window.GetType().Name)
                    Assert.True(window.Visible)
                    Dim list As ListBox = CType(window.Controls.Find("reportLB", True).Single(), ListBox)
                    Assert.Equal(9, list.Items.Count)
                    Assert.Equal("Notes History", CStr(list.Items(4)))
                Finally
                    window.Close()
                End Try
            End Sub,
            Function(caption, text) DialogResult.OK)
        Assert.Empty(shown)
    End Sub

    ''' <summary>Without an asset node selected the command is refused with a message and opens nothing.</summary>
    <Fact>
    Public Sub ReportSelectionNeedsAnAssetSelected()
        Dim report As New ReportComponent()
        report.MainWindow.activeSelection.NodeType = "site"
        Dim shown = MessageBoxAnswerer.Run(Sub() report.Ref.methodInterface("showreportselection", Nothing), Function(caption, text) DialogResult.OK)
        Assert.Equal({"Report|Please Select One or More Active Assets"}, shown)
        Assert.Empty(report.MainWindow.Children)
    End Sub
End Class

Public Class DeletedAssetTests
    Implements IClassFixture(Of ReportDatabase)

    Private ReadOnly _db As ReportDatabase

    Public Sub New(db As ReportDatabase)
        _db = db
    End Sub

    ''' <summary>An asset selected that the database no longer holds: the command says it was deleted and opens nothing.</summary>
    <Fact>
    Public Sub ReportSelectionRefusesADeletedAsset()
        Dim report As ReportComponent = _db.Component()
        report.MainWindow.activeSelection.asset.asset_UUID = Guid.NewGuid.ToString.ToUpper
        Dim shown = MessageBoxAnswerer.Run(Sub() report.Ref.methodInterface("showreportselection", Nothing), Function(caption, text) DialogResult.OK)
        Assert.Equal({"Deleted Asset|This Asset has been deleted"}, shown)
        Assert.Empty(report.MainWindow.Children)
    End Sub
End Class

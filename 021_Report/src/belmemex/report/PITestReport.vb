' Lays out and fills a landscape ActiveReports section report for a motor test, with a page header
' of identity fields, a detail section of averaged and raw values beside two pictures, and a
' footer. The pictures are set through ImageXY and ImageSpread, and insertReportData fills the
' text from a DataSet. Each label or text box is matched by its Tag against the Name column of the
' "ReportInfo" table (header) or the "ChartInfo" table (detail). A control with no matching row is
' hidden. reportinitialize gives both pictures a 1x1 bitmap, which SizeXY and SizeSpread need
' because they read the image resolution.
Imports System.Drawing

Namespace belmemex.report
''' <summary>
''' Summary description for PITestReport.
''' </summary>
Public Class PITestReport
    Inherits BaseReport

    ''' <summary>
    ''' Translation runs after InitializeComponent because the three section fields stay Nothing
    ''' until it has created them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
    End Sub

    ''' <summary>
    ''' These sections are created in InitializeComponent, and their Controls collections are what
    ''' the translator and both populate loops walk.
    ''' </summary>
    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Chart1 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Spread As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private WithEvents motorSectionLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents motorSectionTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents testVoltageTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents testVoltageLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents polarIndexRawLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents daRatioRawLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents polarIndexRawTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents daRatioRawTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents Label5 As GrapeCity.ActiveReports.SectionReportModel.Label
    ''' <summary>
    ''' This box and daRatioAvgTB carry the "polarIndexRaw" and "daRatioRaw" tags and sit under "Raw
    ''' Data", while the *RawTB and *RawLB controls carry the Avg tags; the Tag, not the field name,
    ''' decides which row fills each control.
    ''' </summary>
    Private WithEvents polarIndexRatioTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents daRatioAvgLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents Label1 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents daRatioAvgTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents polarIndexLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents assetConditionTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents assetConditionLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents motorNameLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents testDateLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents motorLocationLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents reportTitleLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents motorNameTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents reportTitleTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents motorLocationTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents testDateTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents submittedByTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents createDateTB As GrapeCity.ActiveReports.SectionReportModel.TextBox
    Private WithEvents submittedByLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents createDateLB As GrapeCity.ActiveReports.SectionReportModel.Label
    Public WithEvents Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public WithEvents Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PITestReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.Chart1 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Spread = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.motorSectionLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.motorSectionTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.testVoltageTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.testVoltageLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.polarIndexRawLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.daRatioRawLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.polarIndexRawTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.daRatioRawTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.Label5 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.polarIndexRatioTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.daRatioAvgLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label1 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.daRatioAvgTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.polarIndexLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.assetConditionTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.assetConditionLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.motorNameLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.testDateLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.motorLocationLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.reportTitleLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.motorNameTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.reportTitleTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.motorLocationTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.testDateTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.submittedByTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.createDateTB = New GrapeCity.ActiveReports.SectionReportModel.TextBox()
        Me.submittedByLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.createDateLB = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorSectionLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorSectionTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testVoltageTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testVoltageLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.polarIndexRawLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.daRatioRawLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.polarIndexRawTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.daRatioRawTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.polarIndexRatioTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.daRatioAvgLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.daRatioAvgTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.polarIndexLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.assetConditionTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.assetConditionLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorNameLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testDateLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorLocationLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.reportTitleLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorNameTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.reportTitleTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorLocationTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testDateTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submittedByTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.createDateTB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submittedByLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.createDateLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Chart1, Me.Spread, Me.motorSectionLB, Me.motorSectionTB, Me.testVoltageTB, Me.testVoltageLB, Me.polarIndexRawLB, Me.daRatioRawLB, Me.polarIndexRawTB, Me.daRatioRawTB, Me.Label5, Me.polarIndexRatioTB, Me.daRatioAvgLB, Me.Label1, Me.daRatioAvgTB, Me.polarIndexLB, Me.assetConditionTB, Me.assetConditionLB})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'Chart1
        '
        Me.Chart1.Height = 5.0!
        Me.Chart1.ImageData = Nothing
        Me.Chart1.Left = 0!
        Me.Chart1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Chart1.Name = "Chart1"
        Me.Chart1.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.Center
        Me.Chart1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Chart1.Top = 0.8125!
        Me.Chart1.Width = 7.75!
        '
        'Spread
        '
        Me.Spread.Height = 4.5!
        Me.Spread.ImageData = Nothing
        Me.Spread.Left = 7.75!
        Me.Spread.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread.Name = "Spread"
        Me.Spread.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.NoAlign
        Me.Spread.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Spread.Top = 1.5!
        Me.Spread.Width = 2.0!
        '
        'motorSectionLB
        '
        Me.motorSectionLB.Height = 0.1875!
        Me.motorSectionLB.HyperLink = Nothing
        Me.motorSectionLB.Left = 0!
        Me.motorSectionLB.Name = "motorSectionLB"
        Me.motorSectionLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.motorSectionLB.Tag = "motorSection"
        Me.motorSectionLB.Text = "Motor Section:"
        Me.motorSectionLB.Top = 0.375!
        Me.motorSectionLB.Width = 1.375!
        '
        'motorSectionTB
        '
        Me.motorSectionTB.Height = 0.1875!
        Me.motorSectionTB.Left = 1.375!
        Me.motorSectionTB.Name = "motorSectionTB"
        Me.motorSectionTB.Style = "white-space: nowrap"
        Me.motorSectionTB.Tag = "motorSection"
        Me.motorSectionTB.Text = "val"
        Me.motorSectionTB.Top = 0.375!
        Me.motorSectionTB.Width = 1.125!
        '
        'testVoltageTB
        '
        Me.testVoltageTB.Height = 0.1875!
        Me.testVoltageTB.Left = 1.375!
        Me.testVoltageTB.Name = "testVoltageTB"
        Me.testVoltageTB.Style = "white-space: nowrap"
        Me.testVoltageTB.Tag = "testVoltage"
        Me.testVoltageTB.Text = "val"
        Me.testVoltageTB.Top = 0.625!
        Me.testVoltageTB.Width = 1.125!
        '
        'testVoltageLB
        '
        Me.testVoltageLB.Height = 0.1875!
        Me.testVoltageLB.HyperLink = Nothing
        Me.testVoltageLB.Left = 0!
        Me.testVoltageLB.Name = "testVoltageLB"
        Me.testVoltageLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.testVoltageLB.Tag = "testVoltage"
        Me.testVoltageLB.Text = "Test Voltage:"
        Me.testVoltageLB.Top = 0.625!
        Me.testVoltageLB.Width = 1.375!
        '
        'polarIndexRawLB
        '
        Me.polarIndexRawLB.Height = 0.1875!
        Me.polarIndexRawLB.HyperLink = Nothing
        Me.polarIndexRawLB.Left = 2.5!
        Me.polarIndexRawLB.Name = "polarIndexRawLB"
        Me.polarIndexRawLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.polarIndexRawLB.Tag = "polarIndexAvg"
        Me.polarIndexRawLB.Text = "Polar. Index:"
        Me.polarIndexRawLB.Top = 0.625!
        Me.polarIndexRawLB.Width = 1.625!
        '
        'daRatioRawLB
        '
        Me.daRatioRawLB.Height = 0.1875!
        Me.daRatioRawLB.HyperLink = Nothing
        Me.daRatioRawLB.Left = 2.5!
        Me.daRatioRawLB.Name = "daRatioRawLB"
        Me.daRatioRawLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.daRatioRawLB.Tag = "daRatioAvg"
        Me.daRatioRawLB.Text = "D/A Ratio:"
        Me.daRatioRawLB.Top = 0.375!
        Me.daRatioRawLB.Width = 1.625!
        '
        'polarIndexRawTB
        '
        Me.polarIndexRawTB.Height = 0.1875!
        Me.polarIndexRawTB.Left = 4.125!
        Me.polarIndexRawTB.Name = "polarIndexRawTB"
        Me.polarIndexRawTB.Style = "white-space: nowrap"
        Me.polarIndexRawTB.Tag = "polarIndexAvg"
        Me.polarIndexRawTB.Text = "val"
        Me.polarIndexRawTB.Top = 0.625!
        Me.polarIndexRawTB.Width = 1.0!
        '
        'daRatioRawTB
        '
        Me.daRatioRawTB.Height = 0.1875!
        Me.daRatioRawTB.Left = 4.125!
        Me.daRatioRawTB.Name = "daRatioRawTB"
        Me.daRatioRawTB.Style = "white-space: nowrap"
        Me.daRatioRawTB.Tag = "daRatioAvg"
        Me.daRatioRawTB.Text = "val"
        Me.daRatioRawTB.Top = 0.375!
        Me.daRatioRawTB.Width = 1.0!
        '
        'Label5
        '
        Me.Label5.Height = 0.1875!
        Me.Label5.HyperLink = Nothing
        Me.Label5.Left = 2.5!
        Me.Label5.Name = "Label5"
        Me.Label5.Style = "font-weight: bold; text-align: left; text-decoration: underline; white-space: no" &
    "wrap"
        Me.Label5.Tag = "averageDataLabel"
        Me.Label5.Text = "Averaged Data"
        Me.Label5.Top = 0.062!
        Me.Label5.Width = 1.625!
        '
        'polarIndexRatioTB
        '
        Me.polarIndexRatioTB.Height = 0.1875!
        Me.polarIndexRatioTB.Left = 6.75!
        Me.polarIndexRatioTB.Name = "polarIndexRatioTB"
        Me.polarIndexRatioTB.Style = "white-space: nowrap"
        Me.polarIndexRatioTB.Tag = "polarIndexRaw"
        Me.polarIndexRatioTB.Text = "val"
        Me.polarIndexRatioTB.Top = 0.6245!
        Me.polarIndexRatioTB.Width = 1.0!
        '
        'daRatioAvgLB
        '
        Me.daRatioAvgLB.Height = 0.1875!
        Me.daRatioAvgLB.HyperLink = Nothing
        Me.daRatioAvgLB.Left = 5.125!
        Me.daRatioAvgLB.Name = "daRatioAvgLB"
        Me.daRatioAvgLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.daRatioAvgLB.Tag = "daRatioRaw"
        Me.daRatioAvgLB.Text = "D/A Ratio:"
        Me.daRatioAvgLB.Top = 0.3745!
        Me.daRatioAvgLB.Width = 1.625!
        '
        'Label1
        '
        Me.Label1.Height = 0.1875!
        Me.Label1.HyperLink = Nothing
        Me.Label1.Left = 5.125!
        Me.Label1.Name = "Label1"
        Me.Label1.Style = "font-weight: bold; text-align: left; text-decoration: underline; white-space: no" &
    "wrap"
        Me.Label1.Tag = "rawDataLabel"
        Me.Label1.Text = "Raw Data"
        Me.Label1.Top = 0.062!
        Me.Label1.Width = 1.625!
        '
        'daRatioAvgTB
        '
        Me.daRatioAvgTB.Height = 0.1875!
        Me.daRatioAvgTB.Left = 6.75!
        Me.daRatioAvgTB.Name = "daRatioAvgTB"
        Me.daRatioAvgTB.Style = "white-space: nowrap"
        Me.daRatioAvgTB.Tag = "daRatioRaw"
        Me.daRatioAvgTB.Text = "val"
        Me.daRatioAvgTB.Top = 0.3745!
        Me.daRatioAvgTB.Width = 1.0!
        '
        'polarIndexLB
        '
        Me.polarIndexLB.Height = 0.1875!
        Me.polarIndexLB.HyperLink = Nothing
        Me.polarIndexLB.Left = 5.125!
        Me.polarIndexLB.Name = "polarIndexLB"
        Me.polarIndexLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.polarIndexLB.Tag = "polarIndexRaw"
        Me.polarIndexLB.Text = "Polar. Index:"
        Me.polarIndexLB.Top = 0.6245!
        Me.polarIndexLB.Width = 1.625!
        '
        'assetConditionTB
        '
        Me.assetConditionTB.Height = 0.1875!
        Me.assetConditionTB.Left = 7.75!
        Me.assetConditionTB.Name = "assetConditionTB"
        Me.assetConditionTB.Style = "text-align: center; white-space: nowrap"
        Me.assetConditionTB.Tag = "assetCondition"
        Me.assetConditionTB.Text = "val"
        Me.assetConditionTB.Top = 0.625!
        Me.assetConditionTB.Width = 2.25!
        '
        'assetConditionLB
        '
        Me.assetConditionLB.Height = 0.1875!
        Me.assetConditionLB.HyperLink = Nothing
        Me.assetConditionLB.Left = 7.75!
        Me.assetConditionLB.Name = "assetConditionLB"
        Me.assetConditionLB.Style = "font-weight: bold; text-align: center; white-space: nowrap"
        Me.assetConditionLB.Tag = "assetCondition"
        Me.assetConditionLB.Text = "Asset Condition:"
        Me.assetConditionLB.Top = 0.375!
        Me.assetConditionLB.Width = 2.25!
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line1, Me.motorNameLB, Me.testDateLB, Me.motorLocationLB, Me.reportTitleLB, Me.motorNameTB, Me.reportTitleTB, Me.motorLocationTB, Me.testDateTB, Me.submittedByTB, Me.createDateTB, Me.submittedByLB, Me.createDateLB})
        Me.PageHeader.Height = 1.0!
        Me.PageHeader.Name = "PageHeader"
        '
        'Line1
        '
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0!
        Me.Line1.LineWeight = 5!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.9375!
        Me.Line1.Width = 10.0!
        Me.Line1.X1 = 0!
        Me.Line1.X2 = 10.0!
        Me.Line1.Y1 = 0.9375!
        Me.Line1.Y2 = 0.9375!
        '
        'motorNameLB
        '
        Me.motorNameLB.Height = 0.1875!
        Me.motorNameLB.HyperLink = Nothing
        Me.motorNameLB.Left = 0!
        Me.motorNameLB.Name = "motorNameLB"
        Me.motorNameLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.motorNameLB.Tag = "AssetName"
        Me.motorNameLB.Text = "Motor Name:"
        Me.motorNameLB.Top = 0.135!
        Me.motorNameLB.Width = 1.375!
        '
        'testDateLB
        '
        Me.testDateLB.Height = 0.1875!
        Me.testDateLB.HyperLink = Nothing
        Me.testDateLB.Left = 0!
        Me.testDateLB.Name = "testDateLB"
        Me.testDateLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.testDateLB.Tag = "TestDate"
        Me.testDateLB.Text = "Test Date:"
        Me.testDateLB.Top = 0.3225!
        Me.testDateLB.Width = 1.375!
        '
        'motorLocationLB
        '
        Me.motorLocationLB.Height = 0.1875!
        Me.motorLocationLB.HyperLink = Nothing
        Me.motorLocationLB.Left = 0!
        Me.motorLocationLB.Name = "motorLocationLB"
        Me.motorLocationLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.motorLocationLB.Tag = "AssetLocation"
        Me.motorLocationLB.Text = "Motor Location:"
        Me.motorLocationLB.Top = 0.6975!
        Me.motorLocationLB.Width = 1.375!
        '
        'reportTitleLB
        '
        Me.reportTitleLB.Height = 0.1875!
        Me.reportTitleLB.HyperLink = Nothing
        Me.reportTitleLB.Left = 0!
        Me.reportTitleLB.Name = "reportTitleLB"
        Me.reportTitleLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.reportTitleLB.Tag = "TestName"
        Me.reportTitleLB.Text = "Report Title:"
        Me.reportTitleLB.Top = 0.51!
        Me.reportTitleLB.Width = 1.375!
        '
        'motorNameTB
        '
        Me.motorNameTB.Height = 0.1875!
        Me.motorNameTB.Left = 1.375!
        Me.motorNameTB.Name = "motorNameTB"
        Me.motorNameTB.Style = "white-space: nowrap"
        Me.motorNameTB.Tag = "AssetName"
        Me.motorNameTB.Text = "val"
        Me.motorNameTB.Top = 0.135!
        Me.motorNameTB.Width = 5.375!
        '
        'reportTitleTB
        '
        Me.reportTitleTB.Height = 0.1875!
        Me.reportTitleTB.Left = 1.375!
        Me.reportTitleTB.Name = "reportTitleTB"
        Me.reportTitleTB.Style = "white-space: nowrap"
        Me.reportTitleTB.Tag = "TestName"
        Me.reportTitleTB.Text = "val"
        Me.reportTitleTB.Top = 0.51!
        Me.reportTitleTB.Width = 8.625!
        '
        'motorLocationTB
        '
        Me.motorLocationTB.Height = 0.1875!
        Me.motorLocationTB.Left = 1.375!
        Me.motorLocationTB.Name = "motorLocationTB"
        Me.motorLocationTB.Style = "white-space: nowrap"
        Me.motorLocationTB.Tag = "AssetLocation"
        Me.motorLocationTB.Text = "val"
        Me.motorLocationTB.Top = 0.6975!
        Me.motorLocationTB.Width = 8.625!
        '
        'testDateTB
        '
        Me.testDateTB.Height = 0.1875!
        Me.testDateTB.Left = 1.375!
        Me.testDateTB.Name = "testDateTB"
        Me.testDateTB.Style = "white-space: nowrap"
        Me.testDateTB.Tag = "TestDate"
        Me.testDateTB.Text = "val"
        Me.testDateTB.Top = 0.3225!
        Me.testDateTB.Width = 5.375!
        '
        'submittedByTB
        '
        Me.submittedByTB.Height = 0.1875!
        Me.submittedByTB.Left = 8.249001!
        Me.submittedByTB.Name = "submittedByTB"
        Me.submittedByTB.Style = "white-space: nowrap"
        Me.submittedByTB.Tag = "Reporter"
        Me.submittedByTB.Text = "val"
        Me.submittedByTB.Top = 0.3225!
        Me.submittedByTB.Width = 1.750999!
        '
        'createDateTB
        '
        Me.createDateTB.Height = 0.1875!
        Me.createDateTB.Left = 8.25!
        Me.createDateTB.Name = "createDateTB"
        Me.createDateTB.Style = "white-space: nowrap"
        Me.createDateTB.Tag = "CreatedDate"
        Me.createDateTB.Text = "val"
        Me.createDateTB.Top = 0.135!
        Me.createDateTB.Width = 1.75!
        '
        'submittedByLB
        '
        Me.submittedByLB.Height = 0.1875!
        Me.submittedByLB.HyperLink = Nothing
        Me.submittedByLB.Left = 6.749001!
        Me.submittedByLB.Name = "submittedByLB"
        Me.submittedByLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.submittedByLB.Tag = "Reporter"
        Me.submittedByLB.Text = "Submitted By:"
        Me.submittedByLB.Top = 0.3225!
        Me.submittedByLB.Width = 1.5!
        '
        'createDateLB
        '
        Me.createDateLB.Height = 0.1875!
        Me.createDateLB.HyperLink = Nothing
        Me.createDateLB.Left = 6.749001!
        Me.createDateLB.Name = "createDateLB"
        Me.createDateLB.Style = "font-weight: bold; text-align: left; white-space: nowrap"
        Me.createDateLB.Tag = "CreatedDate"
        Me.createDateLB.Text = "Create Date:"
        Me.createDateLB.Top = 0.135!
        Me.createDateLB.Width = 1.5!
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line2, Me.Label42, Me.Label43})
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'Line2
        '
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0!
        Me.Line2.LineWeight = 5!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.0625!
        Me.Line2.Width = 10.0!
        Me.Line2.X1 = 0!
        Me.Line2.X2 = 10.0!
        Me.Line2.Y1 = 0.0625!
        Me.Line2.Y2 = 0.0625!
        '
        'Label42
        '
        Me.Label42.Height = 0.1875!
        Me.Label42.HyperLink = Nothing
        Me.Label42.Left = 0!
        Me.Label42.Name = "Label42"
        Me.Label42.Style = ""
        Me.Label42.Text = "Comments:"
        Me.Label42.Top = 0.06200004!
        Me.Label42.Width = 0.8125!
        '
        'Label43
        '
        Me.Label43.Height = 0.4375!
        Me.Label43.HyperLink = Nothing
        Me.Label43.Left = 0.8125!
        Me.Label43.Name = "Label43"
        Me.Label43.Style = ""
        Me.Label43.Text = ""
        Me.Label43.Top = 0.06200004!
        Me.Label43.Width = 9.188!
        '
        'PITestReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 10.0005!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font" &
            "-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Norm" &
            "al"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bol" &
            "d; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font" &
            "-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Norm" &
            "al"))
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorSectionLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorSectionTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testVoltageTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testVoltageLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.polarIndexRawLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.daRatioRawLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.polarIndexRawTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.daRatioRawTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.polarIndexRatioTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.daRatioAvgLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.daRatioAvgTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.polarIndexLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.assetConditionTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.assetConditionLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorNameLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testDateLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorLocationLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.reportTitleLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorNameTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.reportTitleTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorLocationTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testDateTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submittedByTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.createDateTB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submittedByLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.createDateLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    ''' <summary>
    ''' Chart1 is zoom-sized into a 7.75 by 5 inch frame, so any image is scaled to fit.
    ''' </summary>
    Public Property ImageXY As Image
        Set(value As Image)
            Chart1.Image = value
        End Set
        Get
            Return Chart1.Image
        End Get
    End Property

    Public Property ImageSpread As Image
        Set(value As Image)
            Spread.Image = value
        End Set
        Get
            Return Spread.Image
        End Get
    End Property

    ''' <summary>
    ''' Converts the frame's inch size to pixels using the current image's DPI, so at 96 dpi 7.75 by
    ''' 5 inches gives 744 by 480. Chart1.Image must already be set, which reportinitialize
    ''' guarantees.
    ''' </summary>
    Public ReadOnly Property SizeXY As Drawing.Size
        Get
            Dim size As New Drawing.Size(Chart1.Width * Chart1.Image.HorizontalResolution, Chart1.Height * Chart1.Image.VerticalResolution)
            Return size
        End Get
    End Property

    ''' <summary>
    ''' Uses the same conversion for the 2 by 4.5 inch Spread frame, so 96 dpi gives 192 by 432.
    ''' </summary>
    Public ReadOnly Property SizeSpread As Drawing.Size
        Get
            Dim size As New Drawing.Size(Spread.Width * Spread.Image.HorizontalResolution, Spread.Height * Spread.Image.VerticalResolution)
            Return size
        End Get
    End Property

    ''' <summary>
    ''' Comes from the frame size, not the image, so it is always 7.75 / 5 = 1.55 unless the layout
    ''' changes.
    ''' </summary>
    Public ReadOnly Property ImageRatio As Single
        Get
            Return Chart1.Width / Chart1.Height
        End Get
    End Property

    ''' <summary>
    ''' The 1x1 placeholders give SizeXY and SizeSpread a resolution to read before real images are
    ''' assigned, so call this before those properties.
    ''' </summary>
    Public Sub reportinitialize()
        PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape

        Chart1.Image = New Bitmap(1, 1)
        Spread.Image = New Bitmap(1, 1)

    End Sub
    ''' <summary>
    ''' The DataSet must contain "ReportInfo" and "ChartInfo" tables, or the Select calls below fail
    ''' on a null table.
    ''' </summary>
    Public Sub insertReportData(ByVal ds As DataSet)
        populateHeader(ds)
        populateDetailData(ds)
        populateFooter(ds)
    End Sub
    Private Sub populateHeader(ByVal ds As DataSet)
        Dim dt As DataTable
        dt = ds.Tables("ReportInfo")
        ' Only labels and text boxes are filled; Line1 passes through untouched.
        For Each ctrl As GrapeCity.ActiveReports.SectionReportModel.ARControl In PageHeader.Controls
            Dim dr() As DataRow
            Dim name As String = ctrl.Name
            If TypeOf ctrl Is GrapeCity.ActiveReports.SectionReportModel.Label Then
                ' When duplicate names exist, the first matching row is used. Labels take
                ' Display_Name, and text boxes take Value.
                dr = dt.Select("Name = '" + ctrl.Tag + "'")
                Dim label As GrapeCity.ActiveReports.SectionReportModel.Label = TryCast(ctrl, GrapeCity.ActiveReports.SectionReportModel.Label)
                If (dr.Length > 0) Then
                    label.Text = dr(0)("Display_Name")
                Else
                    ' A label and its text box share a Tag, so a field missing from the table
                    ' hides both.
                    label.Visible = False
                End If
            ElseIf TypeOf ctrl Is GrapeCity.ActiveReports.SectionReportModel.TextBox Then
                dr = dt.Select("Name = '" + ctrl.Tag + "'")
                Dim text As GrapeCity.ActiveReports.SectionReportModel.TextBox = TryCast(ctrl, GrapeCity.ActiveReports.SectionReportModel.TextBox)
                If (dr.Length > 0) Then
                    text.Text = dr(0)("Value")
                Else
                    text.Visible = False
                End If
            End If
        Next
        dt = Nothing
    End Sub
    Private Sub populateDetailData(ByVal ds As DataSet)

        Dim dt As DataTable
        dt = ds.Tables("ChartInfo")
        ' Follows the header logic, but adds a unit suffix and an optional background colour taken
        ' from each row.
        For Each ctrl As GrapeCity.ActiveReports.SectionReportModel.ARControl In Detail.Controls
            Dim dr() As DataRow
            If TypeOf ctrl Is GrapeCity.ActiveReports.SectionReportModel.Label Then
                dr = dt.Select("Name = '" + ctrl.Tag + "'")
                Dim label As GrapeCity.ActiveReports.SectionReportModel.Label
                label = TryCast(ctrl, GrapeCity.ActiveReports.SectionReportModel.Label)
                If (dr.Length > 0) Then
                    label.Text = dr(0)("Display_Name")
                    ' When Color_isTransparent is true, the control keeps its designed background.
                    If dr(0)("Color_isTransparent") = False Then
                        ' The Color string is parsed as hex after an "FF" prefix. FromWin32 reads
                        ' the low byte as red, the next as green and the third as blue, so
                        ' "0000FF" yields red.
                        Dim myInteger As Integer = Integer.Parse(("FF" & dr(0)("Color")), System.Globalization.NumberStyles.HexNumber)
                        Dim newProp As System.Drawing.Color = System.Drawing.ColorTranslator.FromWin32(myInteger)
                        label.BackColor = newProp
                    End If
                Else
                    label.Visible = False
                End If
            ElseIf TypeOf ctrl Is GrapeCity.ActiveReports.SectionReportModel.TextBox Then
                dr = dt.Select("Name = '" + ctrl.Tag + "'")
                Dim text As GrapeCity.ActiveReports.SectionReportModel.TextBox
                text = TryCast(ctrl, GrapeCity.ActiveReports.SectionReportModel.TextBox)
                If (dr.Length > 0) Then
                    ' A Value of "2.5" with a Display_EU_Type of "X" displays as "2.5 X", and an
                    ' empty unit leaves a trailing space.
                    text.Text = dr(0)("Value") & " " & dr(0)("Display_EU_Type")
                    If dr(0)("Color_isTransparent") = False Then
                        Dim myInteger As Integer = Integer.Parse(("FF" & dr(0)("Color")), System.Globalization.NumberStyles.HexNumber)
                        Dim newProp As System.Drawing.Color = System.Drawing.ColorTranslator.FromWin32(myInteger)
                        text.BackColor = newProp
                    End If
                Else
                    text.Visible = False
                End If
            End If
        Next
        dt = Nothing
    End Sub

    Public Sub populateFooter(ByVal ds As DataSet)
        Dim data As Integer = 3
    End Sub

End Class
End Namespace

' Defines a landscape ActiveReports section report. The page header and detail bands hold caption
' and value labels, the detail band holds two chart pictures side by side plus a legend picture
' and a spread picture, and the footer holds a rule and two labels. The constructor builds the
' controls and then hands the three sections to ReportTranslator. Callers run reportinitialize
' first to merge or hide the chart slots and to give every picture a placeholder bitmap. They then
' assign images through the Image properties and read the Size properties to learn how many pixels
' to render. ChartRatio splits the combined chart width between the two charts.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

Public Class SVTestReport
    Inherits belmemex.report.BaseReport

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter
    ''' <summary>
    ''' Labels are public so callers can fill their text; most sit in pairs, a right-aligned caption
    ''' followed by a value, e.g. Label32 spans 0–1.125 in and Label33 starts at 1.125 in.
    ''' </summary>
    Public Label32 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label33 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label34 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label35 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label38 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label39 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label48 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label49 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label54 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label55 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label56 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label57 As GrapeCity.ActiveReports.SectionReportModel.Label
    ''' <summary>
    ''' Chart1 and Chart2 start 3.875 and 3.876 in wide, 7.751 in together; reportinitialize and
    ''' setChartRatio only move width between them, keeping that total.
    ''' </summary>
    Private Chart1 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Chart2 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Legend As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Spread As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Label1 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label2 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label4 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label5 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label7 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label8 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label10 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label11 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label13 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label14 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label28 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label29 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label44 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label45 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label46 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label47 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Sub New()
        ' This call is required by the designer.
        Me.PageHeader = Nothing
        Me.Detail = Nothing
        Me.PageFooter = Nothing
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)
    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SVTestReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label38 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label39 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label48 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label49 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Label54 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label55 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label56 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label57 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Chart1 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Chart2 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Legend = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Spread = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Label1 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label2 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label4 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label5 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label7 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label8 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label10 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label11 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label13 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label14 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label28 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label29 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label44 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label45 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label46 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label47 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label48, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label49, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Legend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label46, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label47, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Chart1, Me.Chart2, Me.Legend, Me.Spread, Me.Label1, Me.Label2, Me.Label4, Me.Label5, Me.Label7, Me.Label8, Me.Label10, Me.Label11, Me.Label13, Me.Label14, Me.Label28, Me.Label29, Me.Label44, Me.Label45, Me.Label46, Me.Label47})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label38, Me.Label39, Me.Label48, Me.Label49, Me.Line1, Me.Label54, Me.Label55, Me.Label56, Me.Label57})
        Me.PageHeader.Height = 1.0!
        Me.PageHeader.Name = "PageHeader"
        '
        'PageFooter
        '
        Me.PageFooter.CanShrink = True
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line2, Me.Label42, Me.Label43})
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'Label32
        '
        Me.Label32.Height = 0.1875!
        Me.Label32.HyperLink = Nothing
        Me.Label32.Left = 0!
        Me.Label32.Name = "Label32"
        Me.Label32.Style = "text-align: right"
        Me.Label32.Text = "Label32"
        Me.Label32.Top = 0.5!
        Me.Label32.Width = 1.125!
        '
        'Label33
        '
        Me.Label33.Height = 0.1875!
        Me.Label33.HyperLink = Nothing
        Me.Label33.Left = 1.125!
        Me.Label33.Name = "Label33"
        Me.Label33.Style = ""
        Me.Label33.Text = "Label33"
        Me.Label33.Top = 0.5!
        Me.Label33.Width = 1.875!
        '
        'Label34
        '
        Me.Label34.Height = 0.1875!
        Me.Label34.HyperLink = Nothing
        Me.Label34.Left = 7.125!
        Me.Label34.Name = "Label34"
        Me.Label34.Style = "text-align: right"
        Me.Label34.Text = "Label34"
        Me.Label34.Top = 0.3125!
        Me.Label34.Width = 1.125!
        '
        'Label35
        '
        Me.Label35.Height = 0.1875!
        Me.Label35.HyperLink = Nothing
        Me.Label35.Left = 8.25!
        Me.Label35.Name = "Label35"
        Me.Label35.Style = ""
        Me.Label35.Text = "Label35"
        Me.Label35.Top = 0.3125!
        Me.Label35.Width = 1.875!
        '
        'Label38
        '
        Me.Label38.Height = 0.1875!
        Me.Label38.HyperLink = Nothing
        Me.Label38.Left = 7.125!
        Me.Label38.Name = "Label38"
        Me.Label38.Style = "text-align: right"
        Me.Label38.Text = "Label38"
        Me.Label38.Top = 0.125!
        Me.Label38.Width = 1.125!
        '
        'Label39
        '
        Me.Label39.Height = 0.1875!
        Me.Label39.HyperLink = Nothing
        Me.Label39.Left = 8.25!
        Me.Label39.Name = "Label39"
        Me.Label39.Style = ""
        Me.Label39.Text = "Label39"
        Me.Label39.Top = 0.125!
        Me.Label39.Width = 1.875!
        '
        'Label48
        '
        Me.Label48.Height = 0.1875!
        Me.Label48.HyperLink = Nothing
        Me.Label48.Left = 0!
        Me.Label48.Name = "Label48"
        Me.Label48.Style = "text-align: right"
        Me.Label48.Text = "Label48"
        Me.Label48.Top = 0.3125!
        Me.Label48.Width = 1.125!
        '
        'Label49
        '
        Me.Label49.Height = 0.1875!
        Me.Label49.HyperLink = Nothing
        Me.Label49.Left = 1.125!
        Me.Label49.Name = "Label49"
        Me.Label49.Style = ""
        Me.Label49.Text = "Label49"
        Me.Label49.Top = 0.3125!
        Me.Label49.Width = 1.875!
        '
        'Line1
        '
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0!
        Me.Line1.LineWeight = 5.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.9375!
        Me.Line1.Width = 10.0!
        Me.Line1.X1 = 0!
        Me.Line1.X2 = 10.0!
        Me.Line1.Y1 = 0.9375!
        Me.Line1.Y2 = 0.9375!
        '
        'Label54
        '
        Me.Label54.Height = 0.1875!
        Me.Label54.HyperLink = Nothing
        Me.Label54.Left = 0!
        Me.Label54.Name = "Label54"
        Me.Label54.Style = "text-align: right"
        Me.Label54.Text = "Label54"
        Me.Label54.Top = 0.125!
        Me.Label54.Width = 1.125!
        '
        'Label55
        '
        Me.Label55.Height = 0.1875!
        Me.Label55.HyperLink = Nothing
        Me.Label55.Left = 1.125!
        Me.Label55.Name = "Label55"
        Me.Label55.Style = ""
        Me.Label55.Text = "Label55"
        Me.Label55.Top = 0.125!
        Me.Label55.Width = 1.875!
        '
        'Label56
        '
        Me.Label56.Height = 0.1875!
        Me.Label56.HyperLink = Nothing
        Me.Label56.Left = 0!
        Me.Label56.Name = "Label56"
        Me.Label56.Style = "text-align: right"
        Me.Label56.Text = "Label56"
        Me.Label56.Top = 0.6875!
        Me.Label56.Width = 1.125!
        '
        'Label57
        '
        Me.Label57.Height = 0.1875!
        Me.Label57.HyperLink = Nothing
        Me.Label57.Left = 1.125!
        Me.Label57.Name = "Label57"
        Me.Label57.Style = ""
        Me.Label57.Text = "Label57"
        Me.Label57.Top = 0.6875!
        Me.Label57.Width = 8.625!
        '
        'Chart1
        '
        Me.Chart1.Height = 3.626!
        Me.Chart1.ImageData = Nothing
        Me.Chart1.Left = 0!
        Me.Chart1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Chart1.Name = "Chart1"
        Me.Chart1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Chart1.Top = 1.5625!
        Me.Chart1.Width = 3.875!
        '
        'Chart2
        '
        Me.Chart2.Height = 3.626!
        Me.Chart2.ImageData = Nothing
        Me.Chart2.Left = 3.875!
        Me.Chart2.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Chart2.Name = "Chart2"
        Me.Chart2.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Chart2.Top = 1.5625!
        Me.Chart2.Width = 3.876!
        '
        'Legend
        '
        Me.Legend.Height = 1.375!
        Me.Legend.ImageData = Nothing
        Me.Legend.Left = 8.375!
        Me.Legend.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Legend.Name = "Legend"
        Me.Legend.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Legend.Top = 0.0!
        Me.Legend.Width = 1.375!
        '
        'Spread
        '
        Me.Spread.Height = 4.25!
        Me.Spread.ImageData = Nothing
        Me.Spread.Left = 7.75!
        Me.Spread.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread.Name = "Spread"
        Me.Spread.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Spread.Top = 1.75!
        Me.Spread.Width = 2.0!
        '
        'Label1
        '
        Me.Label1.Height = 0.1875!
        Me.Label1.HyperLink = Nothing
        Me.Label1.Left = 0!
        Me.Label1.Name = "Label1"
        Me.Label1.Style = "text-align: right"
        Me.Label1.Text = "Label1"
        Me.Label1.Top = 0.4375!
        Me.Label1.Width = 1.375!
        '
        'Label2
        '
        Me.Label2.Height = 0.1875!
        Me.Label2.HyperLink = Nothing
        Me.Label2.Left = 1.375!
        Me.Label2.Name = "Label2"
        Me.Label2.Style = ""
        Me.Label2.Text = "Label2"
        Me.Label2.Top = 0.4375!
        Me.Label2.Width = 1.125!
        '
        'Label4
        '
        Me.Label4.Height = 0.1875!
        Me.Label4.HyperLink = Nothing
        Me.Label4.Left = 0!
        Me.Label4.Name = "Label4"
        Me.Label4.Style = "text-align: right"
        Me.Label4.Text = "Label4"
        Me.Label4.Top = 0.625!
        Me.Label4.Width = 1.375!
        '
        'Label5
        '
        Me.Label5.Height = 0.1875!
        Me.Label5.HyperLink = Nothing
        Me.Label5.Left = 1.375!
        Me.Label5.Name = "Label5"
        Me.Label5.Style = ""
        Me.Label5.Text = "Label5"
        Me.Label5.Top = 0.625!
        Me.Label5.Width = 1.125!
        '
        'Label7
        '
        Me.Label7.Height = 0.1875!
        Me.Label7.HyperLink = Nothing
        Me.Label7.Left = 5.125!
        Me.Label7.Name = "Label7"
        Me.Label7.Style = "text-align: right"
        Me.Label7.Text = "Label7"
        Me.Label7.Top = 0.625!
        Me.Label7.Width = 1.375!
        '
        'Label8
        '
        Me.Label8.Height = 0.1875!
        Me.Label8.HyperLink = Nothing
        Me.Label8.Left = 6.5!
        Me.Label8.Name = "Label8"
        Me.Label8.Style = ""
        Me.Label8.Text = "Label8"
        Me.Label8.Top = 0.625!
        Me.Label8.Width = 1.125!
        '
        'Label10
        '
        Me.Label10.Height = 0.1875!
        Me.Label10.HyperLink = Nothing
        Me.Label10.Left = 2.5!
        Me.Label10.Name = "Label10"
        Me.Label10.Style = "text-align: right"
        Me.Label10.Text = "Label10"
        Me.Label10.Top = 0.625!
        Me.Label10.Width = 1.625!
        '
        'Label11
        '
        Me.Label11.Height = 0.1875!
        Me.Label11.HyperLink = Nothing
        Me.Label11.Left = 4.125!
        Me.Label11.Name = "Label11"
        Me.Label11.Style = ""
        Me.Label11.Text = "Label11"
        Me.Label11.Top = 0.625!
        Me.Label11.Width = 1.0!
        '
        'Label13
        '
        Me.Label13.Height = 0.1875!
        Me.Label13.HyperLink = Nothing
        Me.Label13.Left = 2.5!
        Me.Label13.Name = "Label13"
        Me.Label13.Style = "text-align: right"
        Me.Label13.Text = "Label13"
        Me.Label13.Top = 0.4375!
        Me.Label13.Width = 1.625!
        '
        'Label14
        '
        Me.Label14.Height = 0.1875!
        Me.Label14.HyperLink = Nothing
        Me.Label14.Left = 4.125!
        Me.Label14.Name = "Label14"
        Me.Label14.Style = ""
        Me.Label14.Text = "Label14"
        Me.Label14.Top = 0.4375!
        Me.Label14.Width = 1.0!
        '
        'Label28
        '
        Me.Label28.Height = 0.1875!
        Me.Label28.HyperLink = Nothing
        Me.Label28.Left = 7.1875!
        Me.Label28.Name = "Label28"
        Me.Label28.Style = "text-align: right"
        Me.Label28.Text = "Label28"
        Me.Label28.Top = 1.375!
        Me.Label28.Width = 1.375!
        '
        'Label29
        '
        Me.Label29.Height = 0.1875!
        Me.Label29.HyperLink = Nothing
        Me.Label29.Left = 8.625!
        Me.Label29.Name = "Label29"
        Me.Label29.Style = "text-align: center"
        Me.Label29.Text = "Label29"
        Me.Label29.Top = 1.375!
        Me.Label29.Width = 1.125!
        '
        'Label44
        '
        Me.Label44.Height = 0.1875!
        Me.Label44.HyperLink = Nothing
        Me.Label44.Left = 0!
        Me.Label44.Name = "Label44"
        Me.Label44.Style = "text-align: right"
        Me.Label44.Text = "Label44"
        Me.Label44.Top = 5.1875!
        Me.Label44.Width = 1.0!
        '
        'Label45
        '
        Me.Label45.Height = 0.1875!
        Me.Label45.HyperLink = Nothing
        Me.Label45.Left = 1.0!
        Me.Label45.Name = "Label45"
        Me.Label45.Style = ""
        Me.Label45.Text = "Label45"
        Me.Label45.Top = 5.1875!
        Me.Label45.Width = 2.5625!
        '
        'Label46
        '
        Me.Label46.Height = 0.1875!
        Me.Label46.HyperLink = Nothing
        Me.Label46.Left = 3.875!
        Me.Label46.Name = "Label46"
        Me.Label46.Style = "text-align: right"
        Me.Label46.Text = "Label46"
        Me.Label46.Top = 5.1875!
        Me.Label46.Width = 1.0!
        '
        'Label47
        '
        Me.Label47.Height = 0.1875!
        Me.Label47.HyperLink = Nothing
        Me.Label47.Left = 4.875!
        Me.Label47.Name = "Label47"
        Me.Label47.Style = ""
        Me.Label47.Text = "Label47"
        Me.Label47.Top = 5.1875!
        Me.Label47.Width = 2.625!
        '
        'Line2
        '
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0!
        Me.Line2.LineWeight = 5.0!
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
        Me.Label42.Text = "Label42"
        Me.Label42.Top = 0.0625!
        Me.Label42.Width = 0.8125!
        '
        'Label43
        '
        Me.Label43.Height = 0.4375!
        Me.Label43.HyperLink = Nothing
        Me.Label43.Left = 0.8125!
        Me.Label43.Name = "Label43"
        Me.Label43.Style = ""
        Me.Label43.Text = "Label43"
        Me.Label43.Top = 0.0625!
        Me.Label43.Width = 9.188!
        '
        'SVTestReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 9.75!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bo" &
                    "ld; font-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weig" &
                    "ht: bold; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bo" &
                    "ld; font-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label48, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label49, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Legend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label46, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label47, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    ''' <summary>
    ''' Each Image property passes straight through to its picture control, which is set to Zoom so
    ''' any image is scaled into the control's fixed box.
    ''' </summary>
    Public Property ImageXY1 As System.Drawing.Image
        Set(ByVal value As System.Drawing.Image)
            Chart1.Image = value
        End Set
        Get
            Return Chart1.Image
        End Get
    End Property

    Public Property ImageXY2 As System.Drawing.Image
        Set(ByVal value As System.Drawing.Image)
            Chart2.Image = value
        End Set
        Get
            Return Chart2.Image
        End Get
    End Property

    Public Property ImageLegend As System.Drawing.Image
        Set(ByVal value As System.Drawing.Image)
            Legend.Image = value
        End Set
        Get
            Return Legend.Image
        End Get
    End Property

    Public Property ImageSpread As System.Drawing.Image
        Set(ByVal value As System.Drawing.Image)
            Spread.Image = value
        End Set
        Get
            Return Spread.Image
        End Get
    End Property

    ''' <summary>
    ''' The pixel size is the control size in inches times the image's DPI, e.g. 3.875 × 96 = 372 by
    ''' 3.626 × 96 ≈ 348 for a 96 DPI image; it needs an image already in the control, which
    ''' reportinitialize supplies.
    ''' </summary>
    Public ReadOnly Property SizeXY1 As System.Drawing.Size
        Get
            Return New System.Drawing.Size(Chart1.Width * Chart1.Image.HorizontalResolution, Chart1.Height * Chart1.Image.VerticalResolution)
        End Get
    End Property

    Public ReadOnly Property SizeXY2 As System.Drawing.Size
        Get
            Return New System.Drawing.Size(Chart2.Width * Chart2.Image.HorizontalResolution, Chart2.Height * Chart2.Image.VerticalResolution)
        End Get
    End Property

    Public ReadOnly Property SizeLegend As System.Drawing.Size
        Get
            Return New System.Drawing.Size(Legend.Width * Legend.Image.HorizontalResolution, Legend.Height * Legend.Image.VerticalResolution)
        End Get
    End Property

    Public ReadOnly Property SizeSpread As System.Drawing.Size
        Get
            Return New System.Drawing.Size(Spread.Width * Spread.Image.HorizontalResolution, Spread.Height * Spread.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns 1 unless both charts are visible with nonzero width; with the designer
    ''' widths it gives 3.875 / 3.876 ≈ 0.9997.
    ''' </summary>
    Property ChartRatio() As Single
        Get
            If Not (Chart1.Visible And Chart2.Visible) Then Return 1
            If Chart1.Width = 0 Or Chart2.Width = 0 Then Return 1
            Return (Chart1.Width / Chart2.Width)
        End Get
        Set(value As Single)
            setChartRatio(value)
        End Set
    End Property


    Public Sub reportinitialize(showXY1 As Boolean, showXY2 As Boolean)
        ' Landscape is required: the 9.75 in print width plus 1 in of margins exceeds the 8.5 in
        ' portrait paper but fits within 11 in.
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        ' With only XY2 shown, Chart2 takes Chart1's slot and its full 7.751 in, and Chart2's
        ' captions move left in place of Label44/45; with neither shown, both charts hide; with
        ' only XY1 shown, Chart1 absorbs Chart2's width.
        If Not showXY1 Then
            If showXY2 Then
                Chart2.Left = Chart1.Left
                Chart2.Width += Chart1.Width
                Chart1.Width = 0
                Label46.Left = Chart2.Left
                Label47.Left = Label46.Left + Label46.Width
                Label44.Visible = False
                Label45.Visible = False
            Else
                Chart2.Visible = False
            End If
            Chart1.Visible = False
        ElseIf Not showXY2 Then
            Chart1.Width += Chart2.Width
            Chart2.Width = 0
            Chart2.Visible = False
            Label46.Visible = False
            Label47.Visible = False
        End If

        ' Placeholder 1×1 bitmaps give every picture an image, so the Size properties can read a
        ' resolution before real images arrive.
        Chart1.Image = New Bitmap(1, 1)
        Chart2.Image = New Bitmap(1, 1)
        Legend.Image = New Bitmap(1, 1)
        Spread.Image = New Bitmap(1, 1)
    End Sub

    Private Function setChartRatio(ratio As Single) As Single
        ' A ratio of 1, or either chart hidden, leaves the widths as they are and returns Chart2's
        ' width.
        If ratio = 1 Or Not (Chart1.Visible And Chart2.Visible) Then Return Chart2.Width
        Dim total As Single = (Chart1.Width + Chart2.Width)
        ' The total is split so that Chart1 : Chart2 equals ratio, e.g. ratio 3 with 7.751 in
        ' gives Chart2 1.938 in and Chart1 5.813 in, and Chart2 then starts at 5.813 in.
        Dim tmp As Single = total / (ratio + 1.0)
        Dim total1 As Single = tmp * ratio
        Chart1.Width = total1
        Chart2.Width = tmp
        Chart2.Left = Chart1.Left + total1
        ' Chart2's caption pair follows the chart's new left edge.
        Label46.Left = Chart2.Left
        Label47.Left = Label46.Left + Label46.Width
        Return tmp
    End Function

End Class

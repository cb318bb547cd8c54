Partial Public Class CTDReport
    Inherits belmemex.report.BaseReport

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter
    Public Label32 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label33 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label34 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label35 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label38 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label39 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label48 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label49 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label54 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label55 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label56 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label57 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Chart1 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Spread As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Label1 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label2 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label28 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label29 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label44 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label45 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Spread2 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Legend As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Sub New()
        MyBase.New()
        'This call is required by the ActiveReports Designer.
        Me.InitializeComponent()
        'Translations
        ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)
    End Sub

    'Required by the ActiveReports Designer
    'Do not modify the following code with the IDE's code editor; 
    'use the ActiveReports Designer instead.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CTDReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.Chart1 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Spread = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Label1 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label2 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label28 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label29 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label44 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label45 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Spread2 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Legend = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label38 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label39 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label48 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label49 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label54 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label55 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label56 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label57 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.Chart1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Spread,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label28,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label29,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label44,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label45,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Spread2,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Legend,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label32,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label33,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label34,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label35,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label38,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label39,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label48,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label49,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label54,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label55,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label56,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label57,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label42,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.Label43,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me,System.ComponentModel.ISupportInitialize).BeginInit
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Chart1, Me.Spread, Me.Label1, Me.Label2, Me.Label28, Me.Label29, Me.Label44, Me.Label45, Me.Spread2, Me.Legend})
        Me.Detail.Height = 6!
        Me.Detail.Name = "Detail"
        '
        'Chart1
        '
        Me.Chart1.Height = 3.8125!
        Me.Chart1.ImageData = Nothing
        Me.Chart1.Left = 0!
        Me.Chart1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Chart1.Name = "Chart1"
        Me.Chart1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Chart1.Top = 0.25!
        Me.Chart1.Width = 7.75!
        '
        'Spread
        '
        Me.Spread.Height = 4.563!
        Me.Spread.ImageData = Nothing
        Me.Spread.Left = 7.75!
        Me.Spread.LineColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Spread.Name = "Spread"
        Me.Spread.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Spread.Top = 1.436!
        Me.Spread.Width = 2!
        '
        'Label1
        '
        Me.Label1.Height = 0.1875!
        Me.Label1.HyperLink = Nothing
        Me.Label1.Left = 0!
        Me.Label1.Name = "Label1"
        Me.Label1.Style = "text-align: right"
        Me.Label1.Text = "Label1"
        Me.Label1.Top = 0!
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
        Me.Label2.Top = 0!
        Me.Label2.Width = 3.8125!
        '
        'Label28
        '
        Me.Label28.Height = 0.1875!
        Me.Label28.HyperLink = Nothing
        Me.Label28.Left = 5.1875!
        Me.Label28.Name = "Label28"
        Me.Label28.Style = "text-align: right"
        Me.Label28.Text = "Label28"
        Me.Label28.Top = 0!
        Me.Label28.Width = 1.375!
        '
        'Label29
        '
        Me.Label29.Height = 0.1875!
        Me.Label29.HyperLink = Nothing
        Me.Label29.Left = 6.625!
        Me.Label29.Name = "Label29"
        Me.Label29.Style = "text-align: center"
        Me.Label29.Text = "Label29"
        Me.Label29.Top = 0!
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
        Me.Label44.Top = 4!
        Me.Label44.Width = 1!
        '
        'Label45
        '
        Me.Label45.Height = 0.1875!
        Me.Label45.HyperLink = Nothing
        Me.Label45.Left = 1!
        Me.Label45.Name = "Label45"
        Me.Label45.Style = ""
        Me.Label45.Text = "Label45"
        Me.Label45.Top = 4!
        Me.Label45.Width = 2.5625!
        '
        'Spread2
        '
        Me.Spread2.Height = 1.812!
        Me.Spread2.ImageData = Nothing
        Me.Spread2.Left = 0!
        Me.Spread2.LineColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Spread2.Name = "Spread2"
        Me.Spread2.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.TopLeft
        Me.Spread2.Top = 4.1875!
        Me.Spread2.Width = 7.75!
        '
        'Legend
        '
        Me.Legend.Height = 1.436!
        Me.Legend.ImageData = Nothing
        Me.Legend.Left = 7.75!
        Me.Legend.LineColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Legend.Name = "Legend"
        Me.Legend.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.Legend.Top = 0!
        Me.Legend.Width = 2!
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label38, Me.Label39, Me.Label48, Me.Label49, Me.Label54, Me.Label55, Me.Label56, Me.Label57, Me.Line1})
        Me.PageHeader.Height = 1!
        Me.PageHeader.Name = "PageHeader"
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
        'Line1
        '
        Me.Line1.Height = 0!
        Me.Line1.Left = 0!
        Me.Line1.LineWeight = 5!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.9375!
        Me.Line1.Width = 10!
        Me.Line1.X1 = 0!
        Me.Line1.X2 = 10!
        Me.Line1.Y1 = 0.9375!
        Me.Line1.Y2 = 0.9375!
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line2, Me.Label42, Me.Label43})
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'Line2
        '
        Me.Line2.Height = 0!
        Me.Line2.Left = 0!
        Me.Line2.LineWeight = 5!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.0625!
        Me.Line2.Width = 10!
        Me.Line2.X1 = 0!
        Me.Line2.X2 = 10!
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
        Me.Label43.Height = 0.437!
        Me.Label43.HyperLink = Nothing
        Me.Label43.Left = 0.8125!
        Me.Label43.Name = "Label43"
        Me.Label43.Style = ""
        Me.Label43.Text = "Label43"
        Me.Label43.Top = 0.0625!
        Me.Label43.Width = 9.188!
        '
        'CTDReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 9.75!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo"& _ 
            "nt-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bol"& _ 
            "d; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo"& _ 
            "nt-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.Chart1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Spread,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label28,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label29,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label44,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label45,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Spread2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Legend,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label32,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label33,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label34,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label35,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label38,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label39,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label48,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label49,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label54,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label55,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label56,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label57,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label42,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.Label43,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me,System.ComponentModel.ISupportInitialize).EndInit
    End Sub

End Class

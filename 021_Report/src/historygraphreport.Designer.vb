Imports DDCssLib
Imports belmemex.util

Partial Public Class HistoryGraphReport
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
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label54 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label55 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label56 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label57 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label4 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label5 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Chart1 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Label45 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label44 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Spread As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Label14 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Sub New()
        MyBase.New()

        'This call is required by the Active Reports  Designer
        InitializeComponent()

        ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
    End Sub
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoryGraphReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail
        Me.Label4 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label5 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Chart1 = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.Label45 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label44 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Spread = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.Label14 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader
        Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label38 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label39 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line
        Me.Label54 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label55 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label56 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label57 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Line = New GrapeCity.ActiveReports.SectionReportModel.Line
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label4, Me.Label5, Me.Chart1, Me.Label45, Me.Label44, Me.Spread, Me.Label14})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'Label4
        '
        Me.Label4.Height = 0.1875!
        Me.Label4.HyperLink = Nothing
        Me.Label4.Left = 7.75!
        Me.Label4.Name = "Label4"
        Me.Label4.Style = "text-align: center; vertical-align: middle"
        Me.Label4.Text = "Label4"
        Me.Label4.Top = 0.625!
        Me.Label4.Width = 1.375!
        '
        'Label5
        '
        Me.Label5.Height = 0.1875!
        Me.Label5.HyperLink = Nothing
        Me.Label5.Left = 7.875!
        Me.Label5.Name = "Label5"
        Me.Label5.Style = "text-align: center; vertical-align: middle"
        Me.Label5.Text = "Label5"
        Me.Label5.Top = 0.9375!
        Me.Label5.Width = 1.125!
        '
        'Chart1
        '
        Me.Chart1.Height = 5.0!
        Me.Chart1.ImageData = Nothing
        Me.Chart1.Left = 0.0!
        Me.Chart1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Chart1.Name = "Chart1"
        Me.Chart1.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.BottomLeft
        Me.Chart1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Chart1.Top = 0.9791667!
        Me.Chart1.Width = 7.375!
        '
        'Label45
        '
        Me.Label45.Height = 0.1875!
        Me.Label45.HyperLink = Nothing
        Me.Label45.Left = 7.625!
        Me.Label45.Name = "Label45"
        Me.Label45.Style = "text-align: center"
        Me.Label45.Text = "Label45"
        Me.Label45.Top = 0.0625!
        Me.Label45.Width = 1.5625!
        '
        'Label44
        '
        Me.Label44.Height = 0.1875!
        Me.Label44.HyperLink = Nothing
        Me.Label44.Left = 7.9375!
        Me.Label44.Name = "Label44"
        Me.Label44.Style = "text-align: center"
        Me.Label44.Text = "Label44"
        Me.Label44.Top = 0.3125!
        Me.Label44.Width = 1.0!
        '
        'Spread
        '
        Me.Spread.Height = 4.5!
        Me.Spread.ImageData = Nothing
        Me.Spread.Left = 7.375!
        Me.Spread.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread.Name = "Spread"
        Me.Spread.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.TopLeft
        Me.Spread.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Spread.Top = 1.5!
        Me.Spread.Width = 2.0!
        '
        'Label14
        '
        Me.Label14.Height = 0.1875!
        Me.Label14.HyperLink = Nothing
        Me.Label14.Left = 7.6875!
        Me.Label14.Name = "Label14"
        Me.Label14.Style = "text-align: center; vertical-align: top"
        Me.Label14.Text = "Label14"
        Me.Label14.Top = 1.25!
        Me.Label14.Width = 1.5625!
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label38, Me.Label39, Me.Line1, Me.Label54, Me.Label55, Me.Label56, Me.Label57, Me.Line})
        Me.PageHeader.Height = 1.0!
        Me.PageHeader.Name = "PageHeader"
        '
        'Label32
        '
        Me.Label32.Height = 0.1875!
        Me.Label32.HyperLink = Nothing
        Me.Label32.Left = 0.0!
        Me.Label32.Name = "Label32"
        Me.Label32.Style = "text-align: right"
        Me.Label32.Text = "Label32"
        Me.Label32.Top = 0.3125!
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
        Me.Label33.Top = 0.3125!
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
        Me.Label38.Left = 0.0!
        Me.Label38.Name = "Label38"
        Me.Label38.Style = "text-align: right"
        Me.Label38.Text = "Label38"
        Me.Label38.Top = 0.687!
        Me.Label38.Width = 1.125!
        '
        'Label39
        '
        Me.Label39.Height = 0.1875!
        Me.Label39.HyperLink = Nothing
        Me.Label39.Left = 1.125!
        Me.Label39.Name = "Label39"
        Me.Label39.Style = ""
        Me.Label39.Text = "Label39"
        Me.Label39.Top = 0.687!
        Me.Label39.Width = 8.625!
        '
        'Line1
        '
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 5.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.938!
        Me.Line1.Width = 10.0!
        Me.Line1.X1 = 0.0!
        Me.Line1.X2 = 10.0!
        Me.Line1.Y1 = 0.938!
        Me.Line1.Y2 = 0.938!
        '
        'Label54
        '
        Me.Label54.Height = 0.1875!
        Me.Label54.HyperLink = Nothing
        Me.Label54.Left = 0.0!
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
        Me.Label56.Left = 0.0!
        Me.Label56.Name = "Label56"
        Me.Label56.Style = "text-align: right"
        Me.Label56.Text = "Label56"
        Me.Label56.Top = 0.5!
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
        Me.Label57.Top = 0.5!
        Me.Label57.Width = 8.625!
        '
        'Line
        '
        Me.Line.Height = 0.0!
        Me.Line.Left = 0.0!
        Me.Line.LineWeight = 5.0!
        Me.Line.Name = "Line"
        Me.Line.Top = 0.0!
        Me.Line.Width = 10.0!
        Me.Line.X1 = 0.0!
        Me.Line.X2 = 10.0!
        Me.Line.Y1 = 0.0!
        Me.Line.Y2 = 0.0!
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label43, Me.Label42, Me.Line2})
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'Label43
        '
        Me.Label43.Height = 0.4375!
        Me.Label43.HyperLink = Nothing
        Me.Label43.Left = 0.8125!
        Me.Label43.Name = "Label43"
        Me.Label43.Style = ""
        Me.Label43.Text = ""
        Me.Label43.Top = 0.0625!
        Me.Label43.Width = 9.188!
        '
        'Label42
        '
        Me.Label42.Height = 0.1875!
        Me.Label42.HyperLink = Nothing
        Me.Label42.Left = 0.0!
        Me.Label42.Name = "Label42"
        Me.Label42.Style = ""
        Me.Label42.Text = "Comments:"
        Me.Label42.Top = 0.0625!
        Me.Label42.Width = 0.8125!
        '
        'Line2
        '
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0.0!
        Me.Line2.LineWeight = 5.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.063!
        Me.Line2.Width = 10.0!
        Me.Line2.X1 = 0.0!
        Me.Line2.X2 = 10.0!
        Me.Line2.Y1 = 0.063!
        Me.Line2.Y2 = 0.063!
        '
        'HistoryGraphReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 9.75!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-" & _
                    "size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold;" & _
                    " font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-" & _
                    "size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
End Class

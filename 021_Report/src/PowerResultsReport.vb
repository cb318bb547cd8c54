''' <summary>
''' Lays out a landscape report with seven stretched pictures (six charts and a nameplate) and
''' header, detail and footer labels whose text callers set through public fields. The constructor
''' builds the layout and then hands the three sections to the translator. Each Image property reads
''' or replaces one picture's image. Each Size property converts that picture's fixed box from
''' inches to pixels using the image's own resolution, so a caller can render a chart at its printed
''' size. Calling reportinitialize puts a 1x1 bitmap in every picture, so the Size properties have
''' an image to read before real charts are assigned.
''' </summary>
Public Class PowerResultsReport
    Inherits Report.belmemex.report.BaseReport

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' This must come after InitializeComponent, because the section fields stay Nothing until
        ' it creates them; only controls inside these three sections are passed for translation.
        ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)
    End Sub

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PowerResultsReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail
        Me.spVoltage = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.spCurrent = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.spImpedence = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.spSequence = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.spEfficiency = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.spPower = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.spNameplate = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.Label1 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label2 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label28 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label29 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader
        Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label38 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label39 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label48 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label49 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label54 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label55 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label56 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label57 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label
        CType(Me.spVoltage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spCurrent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spImpedence, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spSequence, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spEfficiency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spPower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spNameplate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label29, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.spVoltage, Me.spCurrent, Me.spImpedence, Me.spSequence, Me.spEfficiency, Me.spPower, Me.spNameplate, Me.Label1, Me.Label2, Me.Label28, Me.Label29})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'spVoltage
        '
        Me.spVoltage.Height = 2.75!
        Me.spVoltage.ImageData = Nothing
        Me.spVoltage.Left = 0.0!
        Me.spVoltage.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spVoltage.Name = "spVoltage"
        Me.spVoltage.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spVoltage.Top = 0.1875!
        Me.spVoltage.Width = 4.25!
        '
        'spCurrent
        '
        Me.spCurrent.Height = 1.6875!
        Me.spCurrent.ImageData = Nothing
        Me.spCurrent.Left = 0.0!
        Me.spCurrent.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spCurrent.Name = "spCurrent"
        Me.spCurrent.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spCurrent.Top = 2.937!
        Me.spCurrent.Width = 4.25!
        '
        'spImpedence
        '
        Me.spImpedence.Height = 1.375!
        Me.spImpedence.ImageData = Nothing
        Me.spImpedence.Left = 0.0!
        Me.spImpedence.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spImpedence.Name = "spImpedence"
        Me.spImpedence.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spImpedence.Top = 4.625!
        Me.spImpedence.Width = 4.25!
        '
        'spSequence
        '
        Me.spSequence.Height = 2.6875!
        Me.spSequence.ImageData = Nothing
        Me.spSequence.Left = 4.25!
        Me.spSequence.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spSequence.Name = "spSequence"
        Me.spSequence.PictureAlignment = GrapeCity.ActiveReports.SectionReportModel.PictureAlignment.TopLeft
        Me.spSequence.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spSequence.Top = 3.3125!
        Me.spSequence.Width = 5.5!
        '
        'spEfficiency
        '
        Me.spEfficiency.Height = 1.25!
        Me.spEfficiency.ImageData = Nothing
        Me.spEfficiency.Left = 4.25!
        Me.spEfficiency.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spEfficiency.Name = "spEfficiency"
        Me.spEfficiency.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spEfficiency.Top = 1.75!
        Me.spEfficiency.Width = 4.0625!
        '
        'spPower
        '
        Me.spPower.Height = 1.5625!
        Me.spPower.ImageData = Nothing
        Me.spPower.Left = 4.25!
        Me.spPower.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spPower.Name = "spPower"
        Me.spPower.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spPower.Top = 0.1875!
        Me.spPower.Width = 4.0625!
        '
        'spNameplate
        '
        Me.spNameplate.Height = 3.0!
        Me.spNameplate.ImageData = Nothing
        Me.spNameplate.Left = 8.3125!
        Me.spNameplate.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.spNameplate.Name = "spNameplate"
        Me.spNameplate.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
        Me.spNameplate.Top = 0.0!
        Me.spNameplate.Width = 1.4375!
        '
        'Label1
        '
        Me.Label1.Height = 0.1875!
        Me.Label1.HyperLink = Nothing
        Me.Label1.Left = 0.0!
        Me.Label1.Name = "Label1"
        Me.Label1.Style = "text-align: right"
        Me.Label1.Text = "Label1"
        Me.Label1.Top = 0.0!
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
        Me.Label2.Top = 0.0!
        Me.Label2.Width = 2.875!
        '
        'Label28
        '
        Me.Label28.Height = 0.1875!
        Me.Label28.HyperLink = Nothing
        Me.Label28.Left = 4.25!
        Me.Label28.Name = "Label28"
        Me.Label28.Style = "text-align: right"
        Me.Label28.Text = "Label28"
        Me.Label28.Top = 0.0!
        Me.Label28.Width = 1.375!
        '
        'Label29
        '
        Me.Label29.Height = 0.1875!
        Me.Label29.HyperLink = Nothing
        Me.Label29.Left = 5.6875!
        Me.Label29.Name = "Label29"
        Me.Label29.Style = "text-align: center"
        Me.Label29.Text = "Label29"
        Me.Label29.Top = 0.0!
        Me.Label29.Width = 1.125!
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label38, Me.Label39, Me.Label48, Me.Label49, Me.Label54, Me.Label55, Me.Label56, Me.Label57, Me.Line1})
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
        Me.Label48.Left = 0.0!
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
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 5.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.9375!
        Me.Line1.Width = 10.0!
        Me.Line1.X1 = 0.0!
        Me.Line1.X2 = 10.0!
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
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0.0!
        Me.Line2.LineWeight = 5.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.0625!
        Me.Line2.Width = 10.0!
        Me.Line2.X1 = 0.0!
        Me.Line2.X2 = 10.0!
        Me.Line2.Y1 = 0.0625!
        Me.Line2.Y2 = 0.0625!
        '
        'Label42
        '
        Me.Label42.Height = 0.1875!
        Me.Label42.HyperLink = Nothing
        Me.Label42.Left = 0.0!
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
        'PowerResultsReport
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
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" & _
                    "nt-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold;" & _
                    " font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" & _
                    "nt-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.spVoltage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spCurrent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spImpedence, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spSequence, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spEfficiency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spPower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spNameplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label29, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
    ''' <summary>
    ''' Header labels are public so calling code can set their text at run time; until then each one
    ''' shows its own name as placeholder text.
    ''' </summary>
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
    ''' <summary>
    ''' Thick rule across the full 10-inch header width, drawn just below the header label rows.
    ''' </summary>
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    ''' <summary>
    ''' Picture controls are private and are reached only through the Image and Size properties
    ''' below; each one stretches its image to fill its box.
    ''' </summary>
    Private spVoltage As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private spCurrent As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private spImpedence As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private spSequence As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private spEfficiency As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private spPower As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private spNameplate As GrapeCity.ActiveReports.SectionReportModel.Picture
    ''' <summary>
    ''' Detail labels sit in one row at the top of the 6-inch detail band, above the pictures.
    ''' </summary>
    Public Label1 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label2 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label28 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label29 As GrapeCity.ActiveReports.SectionReportModel.Label
    ''' <summary>
    ''' Thick footer rule across the full width, at the top of the footer band.
    ''' </summary>
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    ''' <summary>
    ''' Label43 is 0.4375 tall, more than twice the height of the other labels, and fills the footer
    ''' width to the right of Label42.
    ''' </summary>
    Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label

    ''' <summary>
    ''' Property to set the image for the chart.
    ''' </summary>
    Public Property ImageVoltage() As System.Drawing.Image
        Get
            Return spVoltage.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' The picture stretches any image set here to its fixed box, so the image's own
            ' dimensions never change the layout.
            spVoltage.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the picture based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizeVoltage() As System.Drawing.Size
        Get
            ' Width and Height are in inches and the resolution is in dots per inch, so their
            ' product is pixels: at 96 dpi the 4.25 by 2.75 inch box gives 408 by 264. The Single
            ' results are converted to Integer for Size. An image must already be set, as
            ' reportinitialize ensures, because the resolution is read from it.
            Return New System.Drawing.Size(spVoltage.Width * spVoltage.Image.HorizontalResolution, spVoltage.Height * spVoltage.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' Property to set the image for the chart.
    ''' </summary>
    Public Property ImageCurrent() As System.Drawing.Image
        Get
            Return spCurrent.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            spCurrent.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the picture based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizeCurrent() As System.Drawing.Size
        Get
            ' Same conversion: at 96 dpi, 4.25 by 1.6875 inches gives 408 by 162.
            Return New System.Drawing.Size(spCurrent.Width * spCurrent.Image.HorizontalResolution, spCurrent.Height * spCurrent.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' Property to set the image for the chart.
    ''' </summary>
    Public Property ImageImpedence() As System.Drawing.Image
        Get
            Return spImpedence.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            spImpedence.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the picture based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizeImpedence() As System.Drawing.Size
        Get
            ' Same conversion: at 96 dpi, 4.25 by 1.375 inches gives 408 by 132.
            Return New System.Drawing.Size(spImpedence.Width * spImpedence.Image.HorizontalResolution, spImpedence.Height * spImpedence.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' Property to set the image for the chart.
    ''' </summary>
    Public Property ImagePower() As System.Drawing.Image
        Get
            Return spPower.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            spPower.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the picture based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizePower() As System.Drawing.Size
        Get
            ' Same conversion: at 96 dpi, 4.0625 by 1.5625 inches gives 390 by 150.
            Return New System.Drawing.Size(spPower.Width * spPower.Image.HorizontalResolution, spPower.Height * spPower.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' Property to set the image for the chart.
    ''' </summary>
    Public Property ImageEfficiency() As System.Drawing.Image
        Get
            Return spEfficiency.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            spEfficiency.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the picture based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizeEfficiency() As System.Drawing.Size
        Get
            ' Same conversion: at 96 dpi, 4.0625 by 1.25 inches gives 390 by 120.
            Return New System.Drawing.Size(spEfficiency.Width * spEfficiency.Image.HorizontalResolution, spEfficiency.Height * spEfficiency.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' Property to set the image for the chart.
    ''' </summary>
    Public Property ImageSequence() As System.Drawing.Image
        Get
            Return spSequence.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            spSequence.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the picture based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizeSequence() As System.Drawing.Size
        Get
            ' Same conversion: at 96 dpi, 5.5 by 2.6875 inches gives 528 by 258.
            Return New System.Drawing.Size(spSequence.Width * spSequence.Image.HorizontalResolution, spSequence.Height * spSequence.Image.VerticalResolution)
        End Get
    End Property


    ''' <summary>
    ''' Property to set the image for the nameplate.
    ''' </summary>
    Public Property ImageNameplate() As System.Drawing.Image
        Get
            Return spNameplate.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            spNameplate.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Property to get the size of the nameplate based on its resolution.
    ''' </summary>
    Public ReadOnly Property SizeNameplate() As System.Drawing.Size
        Get
            ' Same conversion: at 96 dpi, 1.4375 by 3 inches gives 138 by 288.
            Return New System.Drawing.Size(spNameplate.Width * spNameplate.Image.HorizontalResolution, spNameplate.Height * spNameplate.Image.VerticalResolution)
        End Get
    End Property

    ''' <summary>
    ''' Repeats the landscape orientation from InitializeComponent and replaces the image in every
    ''' picture, so any images assigned before this call are discarded.
    ''' </summary>
    Public Sub reportinitialize()

        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape

        ' The 1x1 placeholders give each Size property an image whose resolution it can read;
        ' callers can then size their charts and assign them through the Image properties.
        Me.spVoltage.Image = New Bitmap(1, 1)
        Me.spCurrent.Image = New Bitmap(1, 1)
        Me.spImpedence.Image = New Bitmap(1, 1)
        Me.spPower.Image = New Bitmap(1, 1)
        Me.spEfficiency.Image = New Bitmap(1, 1)
        Me.spSequence.Image = New Bitmap(1, 1)
        Me.spNameplate.Image = New Bitmap(1, 1)


    End Sub
End Class

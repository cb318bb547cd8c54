' Builds a printable asset inventory by copying hidden template labels and lines in the Detail
' section and placing each copy at a running vertical offset. forminitialize fetches the inventory
' through pdo, in chunks when splitDS can divide the selection, and merges the chunks. It then
' adds a location path to every row with addlocationinfotoDs and hands the result to addAsset,
' which prints one group per location. The shared fields lastrowpos, linecount and
' controlNameIndex carry the layout position, the heading-repeat counter and the clone-name suffix
' across every add method. SelectedAssets, pdo, ui and ReportSelection must all be set before
' forminitialize is called.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports belmemex.util
Imports belmemex.reports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports VB = Microsoft.VisualBasic
Imports belmemex.ui
Imports System.ComponentModel

Namespace belmemex.report
    Public Class MotorInventoryReport
        Inherits BaseReport
        Protected first_record_empty As Boolean = True
        ''' <summary>
        ''' Y position, in inches inside Detail, where the next cloned control is placed; it only
        ''' ever grows.
        ''' </summary>
        Protected lastrowpos As Double = 0
        ''' <summary>
        ''' Backing field of SelectedAssets; its "item" table drives the data fetch and the
        ''' alternate-name lookup in addAsset.
        ''' </summary>
        Protected selection As DataSet
        ''' <summary>
        ''' Suffix added to clone names and incremented by addLabelClone, addLabelCloneCondition and
        ''' addHorizLineClone, so the clones they add get distinct names.
        ''' </summary>
        Protected controlNameIndex As Int32 = 0
        ''' <summary>
        ''' Detail height captured in forminitialize before any rows are added; Detail grows by this
        ''' amount each time linecount reaches 33.
        ''' </summary>
        Protected defaultdetailheight As Double = 0.0
        ''' <summary>
        ''' Late-bound data source; getReportAssetInventory, getSiteSegmentChildrenList and
        ''' getSiteAssetAndSegment are called on it.
        ''' </summary>
        Public pdo As Object
        ''' <summary>
        ''' Late-bound; activeselection.pdoDSCallSize and activeSelection.belmemexLogonSiteList are
        ''' read from it.
        ''' </summary>
        Public ui As Object
        ''' <summary>
        ''' When True, labels given a color code get that color as background and black text.
        ''' </summary>
        Public ShowColor As Boolean
        Private pdoSplitSize As Integer
        Private splitSelection() As DataSet
        ''' <summary>
        ''' Counts lines and location groups added; at 33 the Detail is lengthened and the column
        ''' headings are drawn again.
        ''' </summary>
        Public linecount As Integer = 0
        ''' <summary>
        ''' Number of inventory rows printed so far, pushed to the progress bar.
        ''' </summary>
        Public count As Integer = 0
        Public heightdiff As Double = 0
        ''' <summary>
        ''' Late-bound status and progress display; nameCB on it chooses an alternate asset name
        ''' column.
        ''' </summary>
        Public ReportSelection As Object
        ''' <summary>
        ''' Cleared as soon as addAsset visits any inventory row.
        ''' </summary>
        Public is_empty As Boolean = True
        Public getbaselineinfo As DataSet

        ''' <summary>
        ''' ReportTranslator runs after InitializeComponent because the section controls it
        ''' translates must already exist.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'This call is required by the designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)

        End Sub

        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MotorInventoryReport))
            Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
            Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.motoridH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.voltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.horsepowerH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.flaH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.speedH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.locationnameL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.locationname = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.locationline = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.motorid = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.voltage = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.horsepower = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.fla = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.speed = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.testLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.conditionH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.condition = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
            Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.summaryL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.submitterL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.submitter = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.descL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.desc = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.rptdateL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.rptdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
            Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
            CType(Me.motoridH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.voltageH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.horsepowerH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.flaH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.speedH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.locationnameL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.locationname, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.motorid, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.voltage, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.horsepower, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.fla, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.speed, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.conditionH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.condition, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.submitterL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.submitter, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.descL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.desc, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.rptdate, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line3, Me.motoridH, Me.voltageH, Me.horsepowerH, Me.flaH, Me.speedH, Me.locationnameL, Me.locationname, Me.locationline, Me.motorid, Me.voltage, Me.horsepower, Me.fla, Me.speed, Me.testLine, Me.conditionH, Me.condition})
            Me.Detail.Height = 8.0!
            Me.Detail.Name = "Detail"
            Me.Line3.Height = 0!
            Me.Line3.Left = 0.05!
            Me.Line3.LineWeight = 4.0!
            Me.Line3.Name = "Line3"
            Me.Line3.Top = 0.25!
            Me.Line3.Width = 7.5!
            Me.Line3.X1 = 0.05!
            Me.Line3.X2 = 7.55!
            Me.Line3.Y1 = 0.25!
            Me.Line3.Y2 = 0.25!
            Me.motoridH.Height = 0.25!
            Me.motoridH.HyperLink = Nothing
            Me.motoridH.Left = 0.05208333!
            Me.motoridH.Name = "motoridH"
            Me.motoridH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
            Me.motoridH.Text = "Asset ID"
            Me.motoridH.Top = 0!
            Me.motoridH.Width = 2.697917!
            Me.voltageH.Height = 0.25!
            Me.voltageH.HyperLink = Nothing
            Me.voltageH.Left = 3.8125!
            Me.voltageH.Name = "voltageH"
            Me.voltageH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.voltageH.Text = "Voltage"
            Me.voltageH.Top = 0!
            Me.voltageH.Width = 1.052083!
            Me.horsepowerH.Height = 0.25!
            Me.horsepowerH.HyperLink = Nothing
            Me.horsepowerH.Left = 4.864583!
            Me.horsepowerH.Name = "horsepowerH"
            Me.horsepowerH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.horsepowerH.Text = "Horsepower"
            Me.horsepowerH.Top = 0!
            Me.horsepowerH.Width = 1.0625!
            Me.flaH.Height = 0.25!
            Me.flaH.HyperLink = Nothing
            Me.flaH.Left = 5.927083!
            Me.flaH.Name = "flaH"
            Me.flaH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.flaH.Text = "FLA"
            Me.flaH.Top = 0!
            Me.flaH.Width = 0.8125!
            Me.speedH.Height = 0.25!
            Me.speedH.HyperLink = Nothing
            Me.speedH.Left = 6.75!
            Me.speedH.Name = "speedH"
            Me.speedH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.speedH.Text = "Speed"
            Me.speedH.Top = 0!
            Me.speedH.Width = 0.7395833!
            Me.locationnameL.Height = 0.25!
            Me.locationnameL.HyperLink = Nothing
            Me.locationnameL.Left = 0.0625!
            Me.locationnameL.Name = "locationnameL"
            Me.locationnameL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.locationnameL.Text = "Location Name:"
            Me.locationnameL.Top = 0.5!
            Me.locationnameL.Visible = False
            Me.locationnameL.Width = 2.102854!
            Me.locationname.Height = 0.25!
            Me.locationname.HyperLink = Nothing
            Me.locationname.Left = 2.165354!
            Me.locationname.Name = "locationname"
            Me.locationname.Style = "font-size: 10.2pt; font-weight: normal; text-align: left; vertical-align: middle; white-space: nowrap"
            Me.locationname.Text = ""
            Me.locationname.Top = 0.5!
            Me.locationname.Visible = False
            Me.locationname.Width = 5.384646!
            Me.locationline.Height = 0!
            Me.locationline.Left = 0.05!
            Me.locationline.LineWeight = 4.0!
            Me.locationline.Name = "locationline"
            Me.locationline.Top = 0.75!
            Me.locationline.Visible = False
            Me.locationline.Width = 7.5!
            Me.locationline.X1 = 0.05!
            Me.locationline.X2 = 7.55!
            Me.locationline.Y1 = 0.75!
            Me.locationline.Y2 = 0.75!
            Me.motorid.Height = 0.25!
            Me.motorid.HyperLink = Nothing
            Me.motorid.Left = 0.0625!
            Me.motorid.MultiLine = False
            Me.motorid.Name = "motorid"
            Me.motorid.Style = "font-size: 10pt; font-weight: normal; text-align: left; vertical-align: middle; white-space: nowrap"
            Me.motorid.Text = ""
            Me.motorid.Top = 0.75!
            Me.motorid.Visible = False
            Me.motorid.Width = 2.6875!
            Me.voltage.Height = 0.25!
            Me.voltage.HyperLink = Nothing
            Me.voltage.Left = 3.8125!
            Me.voltage.Name = "voltage"
            Me.voltage.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; white-space: nowrap"
            Me.voltage.Text = ""
            Me.voltage.Top = 0.75!
            Me.voltage.Visible = False
            Me.voltage.Width = 1.0521!
            Me.horsepower.Height = 0.25!
            Me.horsepower.HyperLink = Nothing
            Me.horsepower.Left = 4.875!
            Me.horsepower.Name = "horsepower"
            Me.horsepower.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; white-space: nowrap"
            Me.horsepower.Text = ""
            Me.horsepower.Top = 0.75!
            Me.horsepower.Visible = False
            Me.horsepower.Width = 1.0625!
            Me.fla.Height = 0.25!
            Me.fla.HyperLink = Nothing
            Me.fla.Left = 5.9375!
            Me.fla.Name = "fla"
            Me.fla.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; white-space: nowrap"
            Me.fla.Text = ""
            Me.fla.Top = 0.75!
            Me.fla.Visible = False
            Me.fla.Width = 0.8125!
            Me.speed.Height = 0.25!
            Me.speed.HyperLink = Nothing
            Me.speed.Left = 6.75!
            Me.speed.Name = "speed"
            Me.speed.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; white-space: nowrap"
            Me.speed.Text = ""
            Me.speed.Top = 0.75!
            Me.speed.Visible = False
            Me.speed.Width = 0.74!
            Me.testLine.Height = 0!
            Me.testLine.Left = 0.05!
            Me.testLine.LineWeight = 1.0!
            Me.testLine.Name = "testLine"
            Me.testLine.Top = 1.0!
            Me.testLine.Visible = False
            Me.testLine.Width = 7.5!
            Me.testLine.X1 = 0.05!
            Me.testLine.X2 = 7.55!
            Me.testLine.Y1 = 1.0!
            Me.testLine.Y2 = 1.0!
            Me.conditionH.Height = 0.25!
            Me.conditionH.HyperLink = Nothing
            Me.conditionH.Left = 2.812!
            Me.conditionH.Name = "conditionH"
            Me.conditionH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.conditionH.Text = "Health Level"
            Me.conditionH.Top = 0!
            Me.conditionH.Width = 0.990083!
            Me.condition.Height = 0.2!
            Me.condition.HyperLink = Nothing
            Me.condition.Left = 2.927!
            Me.condition.Name = "condition"
            Me.condition.Style = "font-size: 9pt; font-weight: normal; text-align: center; vertical-align: middle; white-space: nowrap"
            Me.condition.Text = ""
            Me.condition.Top = 0.78!
            Me.condition.Visible = False
            Me.condition.Width = 0.875!
            Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line1, Me.Line2, Me.summaryL, Me.submitterL, Me.submitter, Me.descL, Me.desc, Me.rptdateL, Me.rptdate})
            Me.PageHeader.Height = 1.0!
            Me.PageHeader.Name = "PageHeader"
            Me.Line1.Height = 0!
            Me.Line1.Left = 0.05!
            Me.Line1.LineWeight = 4.0!
            Me.Line1.Name = "Line1"
            Me.Line1.Top = 0!
            Me.Line1.Width = 7.5!
            Me.Line1.X1 = 0.05!
            Me.Line1.X2 = 7.55!
            Me.Line1.Y1 = 0!
            Me.Line1.Y2 = 0!
            Me.Line2.Height = 0!
            Me.Line2.Left = 0.05!
            Me.Line2.LineWeight = 4.0!
            Me.Line2.Name = "Line2"
            Me.Line2.Top = 0.9375!
            Me.Line2.Width = 7.5!
            Me.Line2.X1 = 0.05!
            Me.Line2.X2 = 7.55!
            Me.Line2.Y1 = 0.9375!
            Me.Line2.Y2 = 0.9375!
            Me.summaryL.Height = 0.375!
            Me.summaryL.HyperLink = Nothing
            Me.summaryL.Left = 0.052!
            Me.summaryL.Name = "summaryL"
            Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
            Me.summaryL.Text = "Asset Inventory Report"
            Me.summaryL.Top = 0!
            Me.summaryL.Width = 7.403708!
            Me.submitterL.Height = 0.25!
            Me.submitterL.HyperLink = Nothing
            Me.submitterL.Left = 0.052!
            Me.submitterL.Name = "submitterL"
            Me.submitterL.Style = ""
            Me.submitterL.Text = "Submitted By:"
            Me.submitterL.Top = 0.375!
            Me.submitterL.Width = 2.187173!
            Me.submitter.Height = 0.2706694!
            Me.submitter.HyperLink = Nothing
            Me.submitter.Left = 0.0492126!
            Me.submitter.Name = "submitter"
            Me.submitter.Style = "white-space: inherit"
            Me.submitter.Text = ""
            Me.submitter.Top = 0.6397638!
            Me.submitter.Width = 2.638288!
            Me.descL.Height = 0.25!
            Me.descL.HyperLink = Nothing
            Me.descL.Left = 2.6875!
            Me.descL.Name = "descL"
            Me.descL.Style = ""
            Me.descL.Text = "Description:"
            Me.descL.Top = 0.375!
            Me.descL.Width = 2.135335!
            Me.desc.Height = 0.2706693!
            Me.desc.HyperLink = Nothing
            Me.desc.Left = 2.706693!
            Me.desc.Name = "desc"
            Me.desc.Style = "white-space: inherit"
            Me.desc.Text = ""
            Me.desc.Top = 0.6397638!
            Me.desc.Width = 2.606307!
            Me.rptdateL.Height = 0.25!
            Me.rptdateL.HyperLink = Nothing
            Me.rptdateL.Left = 5.3125!
            Me.rptdateL.Name = "rptdateL"
            Me.rptdateL.Style = ""
            Me.rptdateL.Text = "Date:"
            Me.rptdateL.Top = 0.375!
            Me.rptdateL.Width = 1.749508!
            Me.rptdate.Height = 0.25!
            Me.rptdate.HyperLink = Nothing
            Me.rptdate.Left = 5.339567!
            Me.rptdate.Name = "rptdate"
            Me.rptdate.Style = "white-space: nowrap"
            Me.rptdate.Text = ""
            Me.rptdate.Top = 0.6397638!
            Me.rptdate.Width = 1.6875!
            Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label42, Me.Label43})
            Me.PageFooter.Height = 0.5!
            Me.PageFooter.Name = "PageFooter"
            Me.Label42.Height = 0.1875!
            Me.Label42.HyperLink = Nothing
            Me.Label42.Left = 0!
            Me.Label42.Name = "Label42"
            Me.Label42.Style = ""
            Me.Label42.Text = ""
            Me.Label42.Top = 0!
            Me.Label42.Width = 0.8125!
            Me.Label43.Height = 0.4375!
            Me.Label43.HyperLink = Nothing
            Me.Label43.Left = 0.8125!
            Me.Label43.Name = "Label43"
            Me.Label43.Style = ""
            Me.Label43.Text = ""
            Me.Label43.Top = 0!
            Me.Label43.Width = 9.188!
            Me.MasterReport = False
            Me.PageSettings.Margins.Bottom = 0.5!
            Me.PageSettings.Margins.Left = 0.4!
            Me.PageSettings.Margins.Right = 0.4!
            Me.PageSettings.Margins.Top = 0.5!
            Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Portrait
            Me.PageSettings.PaperHeight = 11.0!
            Me.PageSettings.PaperWidth = 8.5!
            Me.PrintWidth = 7.635417!
            Me.Sections.Add(Me.PageHeader)
            Me.Sections.Add(Me.Detail)
            Me.Sections.Add(Me.PageFooter)
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
            CType(Me.motoridH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.voltageH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.horsepowerH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.flaH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.speedH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.locationnameL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.locationname, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.motorid, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.voltage, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.horsepower, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.fla, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.speed, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.conditionH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.condition, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.submitterL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.submitter, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.descL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.desc, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.rptdate, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        End Sub

        ''' <summary>
        ''' Must be assigned before forminitialize, since splitDS and the "item" validity check read
        ''' this dataset.
        ''' </summary>
        Public Property SelectedAssets() As DataSet
            Get
                Return selection
            End Get
            Set(ByVal value As DataSet)
                selection = value
            End Set
        End Property

        Private assetcount As Integer = 0
        Private selectionDScount As Integer = 0
        Private testDS As DataSet
        Public seldatesRB, alldatesRB As Boolean
        Public fromDTP, toDTP As DateTime
        Public ds As DataSet
        Public firedetailspace As Boolean = 1

        Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
        ''' <summary>
        ''' Sections are added in the order PageHeader, Detail, PageFooter, so Sections(1) in the
        ''' add methods is this Detail section.
        ''' </summary>
        Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
        Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
        Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
        Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
        Private summaryL As GrapeCity.ActiveReports.SectionReportModel.Label
        Private submitterL As GrapeCity.ActiveReports.SectionReportModel.Label
        Private submitter As GrapeCity.ActiveReports.SectionReportModel.Label
        Private descL As GrapeCity.ActiveReports.SectionReportModel.Label
        Private desc As GrapeCity.ActiveReports.SectionReportModel.Label
        Private rptdateL As GrapeCity.ActiveReports.SectionReportModel.Label
        Private rptdate As GrapeCity.ActiveReports.SectionReportModel.Label
        Private Line3 As GrapeCity.ActiveReports.SectionReportModel.Line
        ''' <summary>
        ''' Column heading templates; they sit visible at the top of Detail and are cloned again by
        ''' FireDetail.
        ''' </summary>
        Private motoridH As GrapeCity.ActiveReports.SectionReportModel.Label
        Private voltageH As GrapeCity.ActiveReports.SectionReportModel.Label
        Private horsepowerH As GrapeCity.ActiveReports.SectionReportModel.Label
        Private flaH As GrapeCity.ActiveReports.SectionReportModel.Label
        Private speedH As GrapeCity.ActiveReports.SectionReportModel.Label
        Private locationnameL As GrapeCity.ActiveReports.SectionReportModel.Label
        Private locationname As GrapeCity.ActiveReports.SectionReportModel.Label
        Private locationline As GrapeCity.ActiveReports.SectionReportModel.Line
        ''' <summary>
        ''' Row templates are hidden in the designer; only their visible clones print.
        ''' </summary>
        Private motorid As GrapeCity.ActiveReports.SectionReportModel.Label
        Private voltage As GrapeCity.ActiveReports.SectionReportModel.Label
        Private horsepower As GrapeCity.ActiveReports.SectionReportModel.Label
        Private fla As GrapeCity.ActiveReports.SectionReportModel.Label
        Private speed As GrapeCity.ActiveReports.SectionReportModel.Label
        Private testLine As GrapeCity.ActiveReports.SectionReportModel.Line
        Private conditionH As GrapeCity.ActiveReports.SectionReportModel.Label
        Private condition As GrapeCity.ActiveReports.SectionReportModel.Label
        Private Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
        Private Label43 As GrapeCity.ActiveReports.SectionReportModel.Label

        ''' <summary>
        ''' Puts the three arguments in the page header, gathers the inventory data, then lays it
        ''' out; the local ds hides the public field of the same name.
        ''' </summary>
        Public Sub forminitialize(ByVal username As String, ByVal desc As String, ByVal thisrptdate As String)
            Dim collectiveDS As DataSet = Nothing
            Dim ds As System.Data.DataSet
            Dim tables As DataTableCollection
            ReportSelection.ShowStatus = True
            Dim container As DataTable

            ' Read before splitDS, which divides the row count by this chunk size.
            pdoSplitSize = ui.activeselection.pdoDSCallSize
            ' splitDS returns Nothing when it fails, including an empty item table, which sends
            ' the fetch down the single-call path below.
            splitSelection = splitDS(selection)

            Try
                ReportSelection.SetStatusText = MultiLang.Translate("Gathering Report Data...")
                ' Lets the status text repaint before the long data calls block the UI thread.
                System.Windows.Forms.Application.DoEvents()
                ' Without a valid "item" table nothing is fetched or drawn and only the status
                ' display is hidden.
                If General.isValidDatatable(selection, "item") Then

                    defaultdetailheight = Detail.Height
                    Me.submitter.Text = username
                    Me.desc.Text = desc
                    Me.rptdate.Text = thisrptdate

                    If splitSelection Is Nothing Then
                        Dim giv = pdo.getReportAssetInventory(selection)
                        collectiveDS = giv
                    Else
                        Dim h As Integer = 0
                        Dim ds2 As DataSet = Nothing
                        For h = 0 To splitSelection.GetUpperBound(0)
                            Dim giv =
                                pdo.getReportAssetInventory(splitSelection(h))
                            ds2 = giv
                            If collectiveDS Is Nothing Then
                                ' Clone copies only the schema, so the first chunk's rows are not
                                ' doubled when Merge adds every chunk's rows below.
                                collectiveDS = ds2.Clone
                            End If
                            ' Only the first table of each chunk result is merged.
                            collectiveDS.Tables(0).Merge(ds2.Tables(0))
                        Next
                    End If
                    ReportSelection.SetStatusText = MultiLang.Translate("Creating report...")
                    ' Returns a copy with location_info and location_use filled in; collectiveDS
                    ' is emptied by the call.
                    ds = addlocationinfotoDs(collectiveDS)
                    ' One progress step per inventory row; addAsset raises count once per printed
                    ' row.
                    ReportSelection.SetProgressbarMaxValue = ds.Tables("q_belmemex_asset_inventory").Rows.Count
                    addAsset(ds)
                End If
            Catch ex As Exception
                ' Any failure in fetching, merging or layout, including errors rethrown from
                ' addAsset, lands here and is reported as no results.
                ReportSelection.ShowStatus = False
                MsgBox(MultiLang.Translate("No results to display for the Motor Inventory Report!"))

            End Try
            ' Hides the status display on both the success and failure paths.
            ReportSelection.ShowStatus = False

        End Sub

        ''' <summary>
        ''' Cuts the first table into chunks of pdoSplitSize rows. Example: 250 rows, size 100 gives
        ''' splitsize floor(2.5)+1 = 3, so slots 0..3; chunks start at q = 0, 100, 200, splitcounter
        ''' ends at 2 and the array is trimmed to three chunks.
        ''' </summary>
        Private Function splitDS(ByRef preSplitDS As DataSet) As DataSet()
            Dim splitsize As Integer = Math.Floor(preSplitDS.Tables(0).Rows.Count / pdoSplitSize) + 1
            Dim splitSets(splitsize) As DataSet
            Dim splitcounter As Integer = 0
            Try
                For q As Integer = 0 To preSplitDS.Tables(0).Rows.Count - 1
                    splitcounter = Math.Floor(q / pdoSplitSize)
                    ' A new chunk starts at each multiple of the size; Clone gives it an empty
                    ' copy of every table's schema.
                    If q Mod pdoSplitSize = 0 Then splitSets(splitcounter) = preSplitDS.Clone
                    splitSets(splitcounter).Tables(0).ImportRow(preSplitDS.Tables(0).Rows(q))
                Next
                ' Drops unused trailing slots so the caller's GetUpperBound counts only filled
                ' chunks; with zero rows slot 0 stays Nothing, AcceptChanges below throws, and
                ' Nothing is returned.
                ReDim Preserve splitSets(splitcounter)
                For b As Integer = 0 To splitcounter
                    splitSets(b).AcceptChanges()
                Next
            Catch ex As Exception
                Dim discard As String = "a"
                Return Nothing
            End Try
            Return splitSets
        End Function

        ''' <summary>
        ''' Prints rows grouped by location_info: the outer loop runs over all rows sorted by
        ''' location, and a row still flagged location_use = 1 opens a group whose inner loop prints
        ''' every row of that location and clears their flags, so later rows of the same location
        ''' are skipped.
        ''' </summary>
        Public Sub addAsset(ByRef assetds As DataSet)
            If Not General.isValidDatatable(assetds, "q_belmemex_asset_inventory") Then Return
            ' The designer's headings and Line3 occupy the top 0.25 in of Detail; starting at 0.5
            ' places the first location row below them.
            lastrowpos += 0.5
            linecount += 2

            Try
                Dim Table As DataTable
                Dim rowh As DataRow
                Dim row As DataRow
                Dim location_info As String = ""
                Dim locationinfohere As String = ""
                Dim locationinfolength As Int32 = 0
                Dim locationinfosub As Int32 = 0
                For Each rowh In assetds.Tables("q_belmemex_asset_inventory").Select("", "location_info")
                    If rowh("location_use") = 1 Then
                        locationinfohere = rowh("location_info")
                        'Trim to just those leaf elements 
                        locationinfolength = locationinfohere.Length
                        ' Long paths keep their last 97 characters behind a "~"; a 120-character
                        ' path gives Substring(23, 97) and a 98-character result.
                        If locationinfolength > 97 Then
                            locationinfosub = locationinfolength - 97
                            locationinfohere = locationinfohere.Substring(locationinfosub, 97)
                            locationinfohere = "~" & locationinfohere
                        End If
                        ' The caption clone keeps its template text "Location Name:" and shares
                        ' the row's Y position with the path label.
                        addLabelClone(Sections(1), locationnameL)
                        addLabelClone(Sections(1), locationname, locationinfohere)
                        lastrowpos += 0.25
                        addHorizLineClone(Sections(1), locationline, lastrowpos)

                        location_info = rowh("location_info")
                        ' Single quotes are doubled so the path can sit inside the filter's quoted
                        ' literal.
                        For Each row In assetds.Tables("q_belmemex_asset_inventory").Select("location_info = '" & location_info.Replace("'", "''") & "'", "user_tag_ident")
                            Try
                                Dim asset_ident As String = row("user_tag_ident")
                                ' With the name combo enabled, the printed ident comes from the
                                ' chosen column of the matching item row; with zero or several
                                ' matches the inventory's user_tag_ident is kept.
                                If Me.ReportSelection.nameCB.enabled = True Then
                                    Dim itemRows() As DataRow = SelectedAssets.Tables("item").Select("asset_UUID='" & row("asset_UUID").ToString & "' and asset_org_site='" & row("asset_org_site").ToString.Replace("'", "''") & "'")
                                    If itemRows.Length = 1 Then
                                        If Not itemRows(0).Item(Me.ReportSelection.nameCB.selectedItem.tag) Is DBNull.Value Then
                                            asset_ident = itemRows(0).Item(Me.ReportSelection.nameCB.selectedItem.tag)
                                        Else
                                            asset_ident = ""
                                        End If

                                        ' Changing the template's text also renames the heading
                                        ' already at the top of Detail and every heading
                                        ' FireDetail copies later.
                                        motoridH.Text = Me.ReportSelection.nameCB.selectedItem.text
                                    End If
                                End If
                                addLabelClone(Sections(1), motorid, asset_ident)
                                ' The condition cell alone receives the health color code, so only
                                ' it is tinted when ShowColor is on.
                                addLabelCloneCondition(Sections(1), condition, row("belmemex_health_name"), row("lc_color_code"))
                                addLabelClone(Sections(1), voltage, setToDecimalFormat(row("Voltage"), row("Voltage_default_decimal")))
                                addLabelClone(Sections(1), horsepower, setToDecimalFormat(row("HP"), row("HP_default_decimal")))
                                addLabelClone(Sections(1), fla, setToDecimalFormat(row("FLA"), row("FLA_default_decimal")))
                                ' A null Speed prints "N/A" instead of going through decimal
                                ' formatting.
                                If row("Speed") Is DBNull.Value Then
                                    addLabelClone(Sections(1), speed, "N/A")
                                Else
                                    addLabelClone(Sections(1), speed, setToDecimalFormat(row("Speed"), row("Speed_default_decimal")))
                                End If

                                'addlabel responsible for writing data to report

                            Catch ex As Exception
                            End Try
                            ' Runs even when a cell above threw, so every row still gets its
                            ' separator line and is counted.
                            lastrowpos += 0.25
                            addHorizLineClone(Sections(1), testLine, lastrowpos)
                            ' Marks the row as printed so the outer loop does not start a second
                            ' group for its location.
                            row("location_use") = 0
                            count += 1
                            Me.ReportSelection.SetProgressbarValue = count
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        ' A 0.25 in gap and one line count follow each location group.
                        lastrowpos += 0.25
                        linecount += 1
                        If linecount >= 33 Then
                            Try
                                Me.Detail.Height += defaultdetailheight
                                lastrowpos += 0.25
                                linecount = 0
                                FireDetail()
                            Catch ex As Exception
                            End Try
                        End If
                        ' Stretches Detail to cover the last placed control; lastrowpos 9.0 with
                        ' Height 8.0 adds 1.0.
                        If lastrowpos > Me.Detail.Height Then
                            heightdiff = lastrowpos - Me.Detail.Height
                            Me.Detail.Height += heightdiff
                        End If
                        ' Commits the location_use edits made while printing this group.
                        assetds.AcceptChanges()
                    End If
                    Me.is_empty = False
                Next
            Catch ex As Exception
                ' Rethrows so forminitialize's handler reports the failure.
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Copies a template label through ReportsUtility.copyLabel, shows it at the template's X
        ''' and the current lastrowpos, makes its name unique and optionally replaces its text and
        ''' color; returns False on any failure, which callers ignore.
        ''' </summary>
        Public Function addLabelClone(ByRef section As Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label,
                                      Optional ByVal newtext As String = Nothing,
                                      Optional ByVal lc_color_code As String = Nothing) As Boolean
            Dim thelabel As GrapeCity.ActiveReports.SectionReportModel.Label
            Dim rtnval As Boolean = True
            Dim defaultName As String = ""

            Try
                Dim colorint As Integer
                thelabel = ReportsUtility.copyLabel(somelabel)

                thelabel.Visible = True
                thelabel.Location = New System.Drawing.PointF(thelabel.Location.X, lastrowpos)
                thelabel.Name = thelabel.Name & "BelmeMex" & controlNameIndex
                controlNameIndex += 1

                If Not newtext Is Nothing Then thelabel.Text = newtext
                If (Not lc_color_code Is Nothing And ShowColor = True) Then
                    ' The converted integer is read as a Win32 color value by
                    ' ColorTranslator.FromWin32.
                    colorint = General.convertRGBStringToInteger(lc_color_code)
                    thelabel.BackColor = System.Drawing.ColorTranslator.FromWin32(colorint)
                    thelabel.ForeColor = System.Drawing.Color.Black
                End If

                section.Controls.Add(thelabel)

            Catch ex As Exception
                rtnval = False

            End Try

            Return rtnval

        End Function

        ''' <summary>
        ''' Copies a template line to the given Y, or to lastrowpos when the argument is left at -1;
        ''' X positions come from the template.
        ''' </summary>
        Public Sub addHorizLineClone(ByRef section As Section, ByRef someline As GrapeCity.ActiveReports.SectionReportModel.Line, Optional ByVal yposition As Double = -1)
            Dim newline As GrapeCity.ActiveReports.SectionReportModel.Line
            newline = ReportsUtility.copyLine(someline)
            If yposition < 0 Then
                yposition = lastrowpos
            End If
            newline.Y1 = yposition
            newline.Y2 = yposition
            newline.Visible = True
            newline.Name = newline.Name & "BelmeMex" & controlNameIndex
            controlNameIndex += 1
            section.Controls.Add(newline)
            ' Each added line counts toward the 33-line threshold.
            linecount += 1
            ' linecount is reset before FireDetail so the line that FireDetail itself adds through
            ' this method cannot re-enter this block.
            If linecount >= 33 Then
                Try
                    Me.Detail.Height += defaultdetailheight
                    lastrowpos += 0.25
                    linecount = 0
                    FireDetail()

                Catch ex As Exception
                End Try
            End If
            ' Stretches Detail when the layout position has moved past its bottom.
            If lastrowpos > Me.Detail.Height Then
                heightdiff = lastrowpos - Me.Detail.Height
                Me.Detail.Height += heightdiff
            End If

        End Sub

        ''' <summary>
        ''' Parses as Single and formats with FormatNumber; "12.3456" with 2 gives "12.35", and text
        ''' that does not parse comes back unchanged.
        ''' </summary>
        Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String

            Try
                Dim dval As Single = Single.Parse(data_value)
                Return FormatNumber(dval, decimal_point)
            Catch ex As Exception
                Return data_value
            End Try

        End Function

        ''' <summary>
        ''' Redraws the six column headings at lastrowpos, draws the heavy Line3 copy 0.25 in below
        ''' them, and leaves lastrowpos 0.5 in past where the headings started.
        ''' </summary>
        Public Sub FireDetail()
            addJustLabelClone(Sections(1), motoridH)
            addJustLabelClone(Sections(1), conditionH)
            addJustLabelClone(Sections(1), voltageH)
            addJustLabelClone(Sections(1), horsepowerH)
            addJustLabelClone(Sections(1), flaH)
            addJustLabelClone(Sections(1), speedH)
            lastrowpos += 0.25
            addHorizLineClone(Sections(1), Line3, lastrowpos)
            linecount += 1
            lastrowpos += 0.25
        End Sub

        ''' <summary>
        ''' Like addLabelClone but without new text, color or a controlNameIndex suffix on the name.
        ''' </summary>
        Public Function addJustLabelClone(ByRef section As Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label) As Boolean
            Dim label As GrapeCity.ActiveReports.SectionReportModel.Label
            Dim rtnval As Boolean = True
            Try
                label = ReportsUtility.copyLabel(somelabel)
                label.Visible = True
                label.Location = New System.Drawing.PointF(label.Location.X, lastrowpos)
                section.Controls.Add(label)
            Catch ex As Exception
                rtnval = False
            End Try
            Return rtnval

        End Function

        ''' <summary>
        ''' Adds untyped location_info and location_use columns, fetches the site hierarchy and
        ''' asset list once for the segment_site that sorts first, and resolves every row's path
        ''' against those two datasets with General.findassetpathfrom.
        ''' </summary>
        Public Function addlocationinfotoDs(ByVal asset_inventory_dataset As DataSet) As DataSet
            Dim site_asset_dataset As DataSet
            Dim site_segment_dataset As DataSet
            ' Works on a copy so the Select lookups below leave the logon site list untouched.
            Dim belmemex_agent_on_site_dataset As DataSet = CType(Me.ui.activeSelection.belmemexLogonSiteList.copy, DataSet)
            Dim row_belmemex_agent_on_site As DataRow
            Dim asset_path As String = ""
            Dim rows_asset_inventory_this_tag() As DataRow
            Dim rtnds As DataSet
            Dim first_segment_site As String = ""
            Dim first_row_asset_inventory_this_tag As DataRow
            Dim user_tag_ident As String = ""
            Dim asset_uuid As String = ""
            Dim segment_site As String = ""

            ' DataColumnCollection.Add throws when a column of that name already exists, so the
            ' input must not have passed through here before.
            asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Columns.Add("location_info")
            asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Columns.Add("location_use")

            asset_inventory_dataset.AcceptChanges()

            Try
                rows_asset_inventory_this_tag = asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Select("", "segment_site")
                ' An empty inventory table fails here and the exception is rethrown to the caller.
                first_segment_site = rows_asset_inventory_this_tag(0)("segment_site")

                'get the hierarchical list of sites and segments under a site. This will help define where an asset lives within the context
                'of a larger hierarchy
                'populate the report table with location information before sending to report
                site_segment_dataset = pdo.getSiteSegmentChildrenList(first_segment_site)

                'this returns a list of asset_uuid, site_code, asset_number, asset_serial_number
                site_asset_dataset = pdo.getSiteAssetAndSegment(first_segment_site)

                For Each first_row_asset_inventory_this_tag In asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Rows
                    asset_uuid = first_row_asset_inventory_this_tag("asset_UUID").ToString
                    segment_site = first_row_asset_inventory_this_tag("segment_site")
                    ' If several agent rows match, the last one wins. If none match,
                    ' user_tag_ident is empty.
                    user_tag_ident = ""
                    ' If several agent rows match the site, the last one wins; with none,
                    ' user_tag_ident stays empty.
                    For Each row_belmemex_agent_on_site In belmemex_agent_on_site_dataset.Tables("q_belmemex_agent_on_site_list").Select("site_code = '" & segment_site.Replace("'", "''") & "'")
                        user_tag_ident = row_belmemex_agent_on_site("user_tag_ident")
                    Next

                    asset_path = General.findassetpathfrom(asset_uuid, user_tag_ident, site_segment_dataset, site_asset_dataset, "string")

                    Try
                        first_row_asset_inventory_this_tag("location_info") = asset_path
                        first_row_asset_inventory_this_tag("location_use") = 1
                    Catch ex As Exception
                    End Try

                Next
            Catch ex As Exception
                Throw
            End Try


            ' The caller gets an independent copy, while the dataset passed in is left empty by
            ' Clear.
            rtnds = asset_inventory_dataset.Copy
            asset_inventory_dataset.Clear()
            rtnds.AcceptChanges()
            Return rtnds


        End Function

        ''' <summary>
        ''' Same as addLabelClone except the label sits 0.03 in lower, used for the 0.2 in tall
        ''' condition cell in a 0.25 in row.
        ''' </summary>
        Public Function addLabelCloneCondition(ByRef section As Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label,
                                      Optional ByVal newtext As String = Nothing,
                                      Optional ByVal lc_color_code As String = Nothing) As Boolean
            Dim thelabel As GrapeCity.ActiveReports.SectionReportModel.Label
            Dim rtnval As Boolean = True
            Dim defaultName As String = ""

            Try
                Dim colorint As Integer
                thelabel = ReportsUtility.copyLabel(somelabel)

                thelabel.Visible = True
                thelabel.Location = New System.Drawing.PointF(thelabel.Location.X, lastrowpos + 0.03)
                thelabel.Name = thelabel.Name & "BelmeMex" & controlNameIndex
                controlNameIndex += 1

                If Not newtext Is Nothing Then thelabel.Text = newtext
                If (Not lc_color_code Is Nothing And ShowColor = True) Then
                    colorint = General.convertRGBStringToInteger(lc_color_code)
                    thelabel.BackColor = System.Drawing.ColorTranslator.FromWin32(colorint)
                    thelabel.ForeColor = System.Drawing.Color.Black
                End If

                section.Controls.Add(thelabel)

            Catch ex As Exception
                rtnval = False

            End Try

            Return rtnval

        End Function

    End Class

End Namespace

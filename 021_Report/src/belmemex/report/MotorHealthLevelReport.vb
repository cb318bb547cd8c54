' Builds a printable asset report grouped by health level and then by location, with one row of
' asset ID, horsepower, voltage, FLA and speed per asset. forminitialize fetches inventory rows
' for the selected assets, using chunks from splitDS when a chunk size is set. addlocationinfotoDs
' then adds a location path and a usage flag to each row. addAsset walks the rows and places
' clones of the hidden templates in the Detail section. All placement shares the running position
' lastrowpos and the counters linecount and stupidindex, so clones must be added in drawing order.
' ShowColor, ReportSelection, pdo, ui and SelectedAssets must be set before forminitialize runs.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util

Namespace belmemex.report
    Public Class MotorHealthLevelReport
        Inherits BaseReport

        Protected first_record_empty As Boolean = True
        ''' <summary>
        ''' Running vertical position, in inches inside Detail, where the next clone is placed. Each
        ''' clone method reads it, but only the callers advance it, mostly in 0.25 steps.
        ''' </summary>
        Protected lastrowpos As Double = 0
        Protected selection As DataSet
        ''' <summary>
        ''' Counter appended to the names of clones made by addLabelClone and addHorizLineClone so
        ''' their names differ from each other and from the template.
        ''' </summary>
        Protected stupidindex As Integer = 0
        ''' <summary>
        ''' Copied from Detail.Height (8.0 from InitializeComponent) in forminitialize, before any
        ''' growth. It is added to Detail.Height again at each 33-line break.
        ''' </summary>
        Protected defaultdetailheight As Double = 0

        ''' <summary>
        ''' Late-bound data access object; its calls are resolved at run time.
        ''' </summary>
        Public pdo
        Public ui

        Private splitSelection() As DataSet
        Public ReportSelection
        Public ShowColor As Boolean
        Public getbaselineinfo As DataSet
        Private assetcount As Integer = 0
        Private selectionDScount As Integer = 0
        ''' <summary>
        ''' Chunk size for splitDS, read from ui in forminitialize. A zero makes the Ceiling result
        ''' Infinity, and the Integer conversion then throws before splitDS's Try block.
        ''' </summary>
        Private pdoSplitSize As Integer
        Private testDS As DataSet

        Public seldatesRB As Boolean
        Public alldatesRB As Boolean
        Public fromDTP As Date
        Public toDTP As Date
        Public ds As DataSet
        ''' <summary>
        ''' Lines drawn since the last header block. Reaching 33 repeats the column headers through
        ''' FireDetail and resets it to 0.
        ''' </summary>
        Public linecount As Integer = 0
        Public firedetailspace As Boolean = True
        ''' <summary>
        ''' Number of asset rows written, pushed to the progress bar.
        ''' </summary>
        Public count As Integer = 0

        Public heightdiff As Double = 0
        ''' <summary>
        ''' Set to False once addAsset has processed any inventory row.
        ''' </summary>
        Public is_empty As Boolean = True

        Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
        ''' <summary>
        ''' Sections are added as PageHeader, Detail, PageFooter, so Me.Sections(1) used throughout
        ''' is this Detail section.
        ''' </summary>
        Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
        Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
        Private Line1 As Line
        Private Line2 As Line
        Private summaryL As Label
        Private submitterL As Label
        Private submitter As Label
        Private descL As Label
        Private desc As Label
        Private rptdateL As Label
        Private rptdate As Label
        Private motoridH As Label
        Private hpH As Label
        Private voltageH As Label
        Private Line3 As Line
        Private ccsevereL As Label
        Private cccautionL As Label
        Private ccobserverL As Label
        Private ccgoodL As Label
        Private ccnotassignedL As Label
        Private locationnameL As Label
        Private locationname As Label
        Private ccline As Line
        Private locationline As Line
        Private motorid As Label
        Private hp As Label
        Private voltage As Label
        Private testLine As Line
        Private flaH As Label
        Private speedH As Label
        Private fla As Label
        Private speed As Label
        Private Label42 As Label
        Private Label43 As Label

        Public Sub New()
            InitializeComponent()
            ' Translation runs after InitializeComponent so that the controls of all three
            ' sections already exist.
            ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
        End Sub

        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MotorHealthLevelReport))
            Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
            Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
            Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
            Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.summaryL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.submitterL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.submitter = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.descL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.desc = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.rptdateL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.rptdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.motoridH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.hpH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.voltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.ccsevereL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.cccautionL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.ccobserverL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.ccgoodL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.ccnotassignedL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.locationnameL = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.locationname = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.ccline = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.locationline = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.motorid = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.hp = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.voltage = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.testLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
            Me.flaH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.speedH = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.fla = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.speed = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
            Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
            CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.submitterL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.submitter, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.descL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.desc, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.rptdate, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.motoridH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.hpH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.voltageH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ccsevereL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.cccautionL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ccobserverL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ccgoodL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ccnotassignedL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.locationnameL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.locationname, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.motorid, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.hp, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.voltage, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.flaH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.speedH, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.fla, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.speed, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'Detail
            '
            Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.motoridH, Me.hpH, Me.voltageH, Me.Line3, Me.ccsevereL, Me.cccautionL, Me.ccobserverL, Me.ccgoodL, Me.ccnotassignedL, Me.locationnameL, Me.locationname, Me.ccline, Me.locationline, Me.motorid, Me.hp, Me.voltage, Me.testLine, Me.flaH, Me.speedH, Me.fla, Me.speed})
            Me.Detail.Height = 8.0!
            Me.Detail.Name = "Detail"
            '
            'PageHeader
            '
            Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line1, Me.Line2, Me.summaryL, Me.submitterL, Me.submitter, Me.descL, Me.desc, Me.rptdateL, Me.rptdate})
            Me.PageHeader.Height = 1.0!
            Me.PageHeader.Name = "PageHeader"
            '
            'PageFooter
            '
            Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label42, Me.Label43})
            Me.PageFooter.Height = 0.5!
            Me.PageFooter.Name = "PageFooter"
            '
            'Line1
            '
            Me.Line1.Height = 0.0!
            Me.Line1.Left = 0.05!
            Me.Line1.LineWeight = 4!
            Me.Line1.Name = "Line1"
            Me.Line1.Top = 0.0!
            Me.Line1.Width = 7.5!
            Me.Line1.X1 = 0.05!
            Me.Line1.X2 = 7.55!
            Me.Line1.Y1 = 0.0!
            Me.Line1.Y2 = 0.0!
            '
            'Line2
            '
            Me.Line2.Height = 0.0!
            Me.Line2.Left = 0.05!
            Me.Line2.LineWeight = 4!
            Me.Line2.Name = "Line2"
            Me.Line2.Top = 0.9375!
            Me.Line2.Width = 7.5!
            Me.Line2.X1 = 0.05!
            Me.Line2.X2 = 7.55!
            Me.Line2.Y1 = 0.9375!
            Me.Line2.Y2 = 0.9375!
            '
            'summaryL
            '
            Me.summaryL.Height = 0.375!
            Me.summaryL.HyperLink = Nothing
            Me.summaryL.Left = 0.052!
            Me.summaryL.Name = "summaryL"
            Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
            Me.summaryL.Text = "Asset Health Level Report"
            Me.summaryL.Top = 0.0!
            Me.summaryL.Width = 7.452924!
            '
            'submitterL
            '
            Me.submitterL.Height = 0.2155512!
            Me.submitterL.HyperLink = Nothing
            Me.submitterL.Left = 0.052!
            Me.submitterL.Name = "submitterL"
            Me.submitterL.Style = ""
            Me.submitterL.Text = "Submitted By:"
            Me.submitterL.Top = 0.375!
            Me.submitterL.Width = 2.236386!
            '
            'submitter
            '
            Me.submitter.Height = 0.2706694!
            Me.submitter.HyperLink = Nothing
            Me.submitter.Left = 0.07381889!
            Me.submitter.Name = "submitter"
            Me.submitter.Style = "white-space: inherit"
            Me.submitter.Text = ""
            Me.submitter.Top = 0.6151575!
            Me.submitter.Width = 2.613681!
            '
            'descL
            '
            Me.descL.Height = 0.25!
            Me.descL.HyperLink = Nothing
            Me.descL.Left = 2.682087!
            Me.descL.Name = "descL"
            Me.descL.Style = ""
            Me.descL.Text = "Description:"
            Me.descL.Top = 0.3690945!
            Me.descL.Width = 2.239173!
            '
            'desc
            '
            Me.desc.Height = 0.2711615!
            Me.desc.HyperLink = Nothing
            Me.desc.Left = 2.706693!
            Me.desc.Name = "desc"
            Me.desc.Style = "white-space: inherit"
            Me.desc.Text = ""
            Me.desc.Top = 0.6151575!
            Me.desc.Width = 2.918307!
            '
            'rptdateL
            '
            Me.rptdateL.Height = 0.2401575!
            Me.rptdateL.HyperLink = Nothing
            Me.rptdateL.Left = 5.625!
            Me.rptdateL.Name = "rptdateL"
            Me.rptdateL.Style = ""
            Me.rptdateL.Text = "Date:"
            Me.rptdateL.Top = 0.375!
            Me.rptdateL.Width = 1.437008!
            '
            'rptdate
            '
            Me.rptdate.Height = 0.25!
            Me.rptdate.HyperLink = Nothing
            Me.rptdate.Left = 5.634842!
            Me.rptdate.Name = "rptdate"
            Me.rptdate.Style = "white-space: nowrap"
            Me.rptdate.Text = ""
            Me.rptdate.Top = 0.6151575!
            Me.rptdate.Width = 1.4375!
            '
            'motoridH
            '
            Me.motoridH.Height = 0.25!
            Me.motoridH.HyperLink = Nothing
            Me.motoridH.Left = 0.052!
            Me.motoridH.Name = "motoridH"
            Me.motoridH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
            Me.motoridH.Text = "Asset ID"
            Me.motoridH.Top = 0.0!
            Me.motoridH.Width = 2.948!
            '
            'hpH
            '
            Me.hpH.Height = 0.25!
            Me.hpH.HyperLink = Nothing
            Me.hpH.Left = 4.0!
            Me.hpH.Name = "hpH"
            Me.hpH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.hpH.Text = "Horsepower"
            Me.hpH.Top = 0.0!
            Me.hpH.Width = 1.125!
            '
            'voltageH
            '
            Me.voltageH.Height = 0.25!
            Me.voltageH.HyperLink = Nothing
            Me.voltageH.Left = 5.125!
            Me.voltageH.Name = "voltageH"
            Me.voltageH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.voltageH.Text = "Voltage"
            Me.voltageH.Top = 0.0!
            Me.voltageH.Width = 0.9375!
            '
            'Line3
            '
            Me.Line3.Height = 0.0!
            Me.Line3.Left = 0.05!
            Me.Line3.LineWeight = 4!
            Me.Line3.Name = "Line3"
            Me.Line3.Top = 0.25!
            Me.Line3.Width = 7.5!
            Me.Line3.X1 = 0.05!
            Me.Line3.X2 = 7.55!
            Me.Line3.Y1 = 0.25!
            Me.Line3.Y2 = 0.25!
            '
            'ccsevereL
            '
            Me.ccsevereL.Height = 0.25!
            Me.ccsevereL.HyperLink = Nothing
            Me.ccsevereL.Left = 0.052!
            Me.ccsevereL.Name = "ccsevereL"
            Me.ccsevereL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.ccsevereL.Text = "Asset Health:      Severe"
            Me.ccsevereL.Top = 1.0!
            Me.ccsevereL.Visible = False
            Me.ccsevereL.Width = 7.5105!
            '
            'cccautionL
            '
            Me.cccautionL.Height = 0.25!
            Me.cccautionL.HyperLink = Nothing
            Me.cccautionL.Left = 0.052!
            Me.cccautionL.Name = "cccautionL"
            Me.cccautionL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.cccautionL.Text = "Asset Health:      Caution"
            Me.cccautionL.Top = 2.010417!
            Me.cccautionL.Visible = False
            Me.cccautionL.Width = 7.5!
            '
            'ccobserverL
            '
            Me.ccobserverL.Height = 0.25!
            Me.ccobserverL.HyperLink = Nothing
            Me.ccobserverL.Left = 0.052!
            Me.ccobserverL.Name = "ccobserverL"
            Me.ccobserverL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.ccobserverL.Text = "Asset Health:      Observe"
            Me.ccobserverL.Top = 3.010417!
            Me.ccobserverL.Visible = False
            Me.ccobserverL.Width = 7.5!
            '
            'ccgoodL
            '
            Me.ccgoodL.Height = 0.25!
            Me.ccgoodL.HyperLink = Nothing
            Me.ccgoodL.Left = 0.0625!
            Me.ccgoodL.Name = "ccgoodL"
            Me.ccgoodL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.ccgoodL.Text = "Asset Health:      Good"
            Me.ccgoodL.Top = 4.0!
            Me.ccgoodL.Visible = False
            Me.ccgoodL.Width = 7.5!
            '
            'ccnotassignedL
            '
            Me.ccnotassignedL.Height = 0.25!
            Me.ccnotassignedL.HyperLink = Nothing
            Me.ccnotassignedL.Left = 0.052!
            Me.ccnotassignedL.Name = "ccnotassignedL"
            Me.ccnotassignedL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.ccnotassignedL.Text = "Asset Health:      Un-Assigned"
            Me.ccnotassignedL.Top = 5.0!
            Me.ccnotassignedL.Visible = False
            Me.ccnotassignedL.Width = 7.5!
            '
            'locationnameL
            '
            Me.locationnameL.Height = 0.25!
            Me.locationnameL.HyperLink = Nothing
            Me.locationnameL.Left = 0.052!
            Me.locationnameL.Name = "locationnameL"
            Me.locationnameL.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
            Me.locationnameL.Text = "Location Name:"
            Me.locationnameL.Top = 1.25!
            Me.locationnameL.Visible = False
            Me.locationnameL.Width = 2.088748!
            '
            'locationname
            '
            Me.locationname.Height = 0.25!
            Me.locationname.HyperLink = Nothing
            Me.locationname.Left = 2.165354!
            Me.locationname.Name = "locationname"
            Me.locationname.Style = "font-size: 10.2pt; font-weight: normal; text-align: left; vertical-align: middle; " &
    "white-space: nowrap"
            Me.locationname.Text = ""
            Me.locationname.Top = 1.25!
            Me.locationname.Visible = False
            Me.locationname.Width = 5.384646!
            '
            'ccline
            '
            Me.ccline.Height = 0.0!
            Me.ccline.Left = 0.0625!
            Me.ccline.LineWeight = 4!
            Me.ccline.Name = "ccline"
            Me.ccline.Top = 1.25!
            Me.ccline.Visible = False
            Me.ccline.Width = 7.5!
            Me.ccline.X1 = 0.0625!
            Me.ccline.X2 = 7.5625!
            Me.ccline.Y1 = 1.25!
            Me.ccline.Y2 = 1.25!
            '
            'locationline
            '
            Me.locationline.Height = 0.0!
            Me.locationline.Left = 0.0625!
            Me.locationline.LineWeight = 4!
            Me.locationline.Name = "locationline"
            Me.locationline.Top = 1.5!
            Me.locationline.Visible = False
            Me.locationline.Width = 7.5!
            Me.locationline.X1 = 0.0625!
            Me.locationline.X2 = 7.5625!
            Me.locationline.Y1 = 1.5!
            Me.locationline.Y2 = 1.5!
            '
            'motorid
            '
            Me.motorid.Height = 0.25!
            Me.motorid.HyperLink = Nothing
            Me.motorid.Left = 0.052!
            Me.motorid.MultiLine = False
            Me.motorid.Name = "motorid"
            Me.motorid.Style = "font-size: 10.2pt; font-weight: normal; text-align: left; vertical-align: middle; " &
    "white-space: nowrap"
            Me.motorid.Text = ""
            Me.motorid.Top = 1.5!
            Me.motorid.Visible = False
            Me.motorid.Width = 3.948!
            '
            'hp
            '
            Me.hp.Height = 0.25!
            Me.hp.HyperLink = Nothing
            Me.hp.Left = 4.0!
            Me.hp.Name = "hp"
            Me.hp.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle;" &
    " white-space: nowrap"
            Me.hp.Text = ""
            Me.hp.Top = 1.5!
            Me.hp.Visible = False
            Me.hp.Width = 1.125!
            '
            'voltage
            '
            Me.voltage.Height = 0.25!
            Me.voltage.HyperLink = Nothing
            Me.voltage.Left = 5.125!
            Me.voltage.Name = "voltage"
            Me.voltage.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle;" &
    " white-space: nowrap"
            Me.voltage.Text = ""
            Me.voltage.Top = 1.5!
            Me.voltage.Visible = False
            Me.voltage.Width = 0.938!
            '
            'testLine
            '
            Me.testLine.Height = 0.0!
            Me.testLine.Left = 0.05!
            Me.testLine.LineWeight = 1!
            Me.testLine.Name = "testLine"
            Me.testLine.Top = 1.75!
            Me.testLine.Visible = False
            Me.testLine.Width = 7.5!
            Me.testLine.X1 = 0.05!
            Me.testLine.X2 = 7.55!
            Me.testLine.Y1 = 1.75!
            Me.testLine.Y2 = 1.75!
            '
            'flaH
            '
            Me.flaH.Height = 0.25!
            Me.flaH.HyperLink = Nothing
            Me.flaH.Left = 6.063001!
            Me.flaH.Name = "flaH"
            Me.flaH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.flaH.Text = "FLA"
            Me.flaH.Top = 0.0!
            Me.flaH.Width = 0.8125!
            '
            'speedH
            '
            Me.speedH.Height = 0.25!
            Me.speedH.HyperLink = Nothing
            Me.speedH.Left = 6.875!
            Me.speedH.Name = "speedH"
            Me.speedH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
            Me.speedH.Text = "Speed"
            Me.speedH.Top = 0.0!
            Me.speedH.Width = 0.687333!
            '
            'fla
            '
            Me.fla.Height = 0.25!
            Me.fla.HyperLink = Nothing
            Me.fla.Left = 6.0625!
            Me.fla.Name = "fla"
            Me.fla.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; " &
    "white-space: nowrap"
            Me.fla.Text = ""
            Me.fla.Top = 1.5!
            Me.fla.Visible = False
            Me.fla.Width = 0.8125!
            '
            'speed
            '
            Me.speed.Height = 0.25!
            Me.speed.HyperLink = Nothing
            Me.speed.Left = 6.875!
            Me.speed.Name = "speed"
            Me.speed.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; " &
    "white-space: nowrap"
            Me.speed.Text = ""
            Me.speed.Top = 1.5!
            Me.speed.Visible = False
            Me.speed.Width = 0.6875!
            '
            'Label42
            '
            Me.Label42.Height = 0.1875!
            Me.Label42.HyperLink = Nothing
            Me.Label42.Left = 0.0!
            Me.Label42.Name = "Label42"
            Me.Label42.Style = ""
            Me.Label42.Text = ""
            Me.Label42.Top = 0.0!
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
            Me.Label43.Top = 0.0!
            Me.Label43.Width = 9.188!
            '
            'MotorHealthLevelReport
            '
            Me.MasterReport = False
            Me.PageSettings.Margins.Bottom = 0.5!
            Me.PageSettings.Margins.Left = 0.4!
            Me.PageSettings.Margins.Right = 0.4!
            Me.PageSettings.Margins.Top = 0.5!
            Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Portrait
            Me.PageSettings.PaperHeight = 11.0!
            Me.PageSettings.PaperWidth = 8.5!
            Me.PrintWidth = 7.604167!
            Me.Sections.Add(Me.PageHeader)
            Me.Sections.Add(Me.Detail)
            Me.Sections.Add(Me.PageFooter)
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bo" &
            "ld; font-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight" &
            ": bold; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
            Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold" &
            "; font-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
            CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.submitterL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.submitter, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.descL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.desc, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.rptdate, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.motoridH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.hpH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.voltageH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ccsevereL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.cccautionL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ccobserverL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ccgoodL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ccnotassignedL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.locationnameL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.locationname, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.motorid, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.hp, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.voltage, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.flaH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.speedH, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.fla, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.speed, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

        End Sub

        ''' <summary>
        ''' Wraps the selection DataSet. forminitialize requires its "item" table, and addAsset
        ''' looks up rows there by asset_UUID and asset_org_site.
        ''' </summary>
        Public Property SelectedAssets() As DataSet
            Get
                SelectedAssets = selection
            End Get
            Set(value As DataSet)
                selection = value
            End Set
        End Property

        Public Sub forminitialize(username As String, desc As String, thisrptdate As String)
            Dim assetType As String = ""
            Dim emptyStr As String = ""
            Dim lc_color_code As String = ""
            Dim tmpds_locationname_inventory As DataSet
            Dim pdmads_asset_inventory As New DataSet

            ' Must be read before splitDS, which divides by it.
            pdoSplitSize = ui.activeselection.pdoDSCallSize
            ReportSelection.ShowStatus = True
            Try
                ReportSelection.SetStatusText = MultiLang.Translate("Gathering Report Data...")
                Application.DoEvents()
                ' With no valid "item" table nothing is drawn and only the status display is
                ' hidden.
                If General.isValidDatatable(selection, "item") Then
                    defaultdetailheight = Detail.Height
                    submitter.Text = username
                    Me.desc.Text = desc
                    rptdate.Text = thisrptdate
                    ' Nothing means splitting failed, so the whole selection goes to the one call
                    ' below.
                    splitSelection = splitDS(selection)

                    If splitSelection Is Nothing Then
                        pdmads_asset_inventory = pdo.getReportAssetInventory(selection)

                    Else
                        Dim i As Integer = 0
                        Dim tempds As DataSet = Nothing
                        For index = 0 To splitSelection.GetUpperBound(0)
                            tempds = pdo.getReportAssetInventory(splitSelection(index))
                            ' The first chunk's schema is cloned so that Tables(0) exists as the
                            ' merge target. Later chunks are merged into that table.
                            If pdmads_asset_inventory.Tables.Count = 0 Then
                                pdmads_asset_inventory = tempds.Clone()
                            End If

                            pdmads_asset_inventory.Tables(0).Merge(tempds.Tables(0))
                        Next
                    End If


                    ReportSelection.SetStatusText = MultiLang.Translate("Creating report...")
                    Application.DoEvents()
                    ' Returns a new DataSet and clears pdmads_asset_inventory, so only the
                    ' returned copy holds rows from here on.
                    tmpds_locationname_inventory = addlocationinfotoDs(pdmads_asset_inventory)
                    ReportSelection.SetProgressbarMaxValue = tmpds_locationname_inventory.Tables("q_belmemex_asset_inventory").Rows.Count
                    addAsset(tmpds_locationname_inventory)
                End If
            Catch ex As Exception
                ReportSelection.ShowStatus = False
                MsgBox(MultiLang.Translate("No results to display for the Motor Health Level Report!"))
            End Try
            ReportSelection.ShowStatus = False


        End Sub

        ''' <summary>
        ''' Example with 250 rows and a size of 100: arr_length is Ceiling(2.5) = 3, rows 0–99 go to
        ''' chunk 0, 100–199 to chunk 1 and 200–249 to chunk 2. With zero rows the result is an
        ''' empty array, not Nothing.
        ''' </summary>
        Private Function splitDS(ByRef preSplitDS As DataSet) As DataSet()
            Dim arr_length As Integer = Math.Ceiling(preSplitDS.Tables(0).Rows.Count / pdoSplitSize)
            Dim newAssetIDs(arr_length - 1) As DataSet
            Dim arr_index As Integer = 0

            Try
                For index = 0 To preSplitDS.Tables(0).Rows.Count - 1
                    arr_index = Math.Floor(index / pdoSplitSize)
                    If (index Mod pdoSplitSize = 0) Then
                        ' Clone copies only the schema, so each chunk starts empty. A new chunk
                        ' starts whenever index is a multiple of the size.
                        newAssetIDs(arr_index) = preSplitDS.Clone()
                    End If
                    newAssetIDs(arr_index).Tables(0).ImportRow(preSplitDS.Tables(0).Rows(index))
                Next

                For index = 0 To arr_length - 1
                    ' Marks the imported rows as unchanged in each chunk.
                    newAssetIDs(index).AcceptChanges()
                Next
            Catch e As Exception
                Return Nothing
            End Try
            Return newAssetIDs
        End Function

        Public Sub addAsset(ByRef assetds As DataSet)
            Dim assetrowval As DataRow
            Dim locationrowval As DataRow
            Dim barlengthval As Integer
            Dim tmpassettype As String = ""
            Dim tmplocationinfo As String = ""
            Dim actlocationinfo As String = ""
            Dim hlevel As String = ""
            Dim tmphlevel As String = 0
            Dim locationinfoval As String = ""
            Dim substrlen As Integer = 0
            Dim pos As Integer = 0


            ' Without the inventory table, nothing is drawn and no counters move.
            If Not General.isValidDatatable(assetds, "q_belmemex_asset_inventory") Then
                Exit Sub
            End If

            ' Leaves a half-inch gap above the first group and counts two lines for it.
            lastrowpos += 0.5
            linecount += 2 'A line is added for spacing after Asset name
            Try
                ' The outer, middle and inner loops each emit a heading only for rows whose
                ' location_use is still 1. The inner loop sets every asset it writes to 0. So the
                ' first row of a health level draws that level's heading and all of its locations,
                ' and the later rows of that level are skipped.
                For Each assetrowval In assetds.Tables("q_belmemex_asset_inventory").Select("", "lc_health_level_id")

                    If (assetrowval("location_use") = 1) Then
                        tmphlevel = assetrowval("lc_health_level_id")
                        hlevel = assetrowval("lc_color_code")

                        ' Levels 5, 4, 3, 2 and 0 map to Good, Observe, Caution, Severe and
                        ' Un-Assigned. Any other value draws no heading label, but the line and
                        ' its locations still follow.
                        Select Case tmphlevel
                            Case 5
                                addJustLabelClonewithColors(Me.Sections(1), Me.ccgoodL, hlevel)
                            Case 4
                                addJustLabelClonewithColors(Me.Sections(1), Me.ccobserverL, hlevel)
                            Case 3
                                addJustLabelClonewithColors(Me.Sections(1), Me.cccautionL, hlevel)
                            Case 2
                                addJustLabelClonewithColors(Me.Sections(1), Me.ccsevereL, hlevel)
                            Case 0
                                addJustLabelClonewithColors(Me.Sections(1), Me.ccnotassignedL, hlevel)
                        End Select

                        lastrowpos += 0.25
                        addHorizLineClone(Me.Sections(1), Me.ccline, lastrowpos)


                        ' Visits all rows of this level in location order. Only the first unused
                        ' row per location passes the check below.
                        For Each locationrowval In assetds.Tables("q_belmemex_asset_inventory").Select("lc_health_level_id = '" & tmphlevel & "'", "location_info")

                            If (locationrowval("location_use") = 1) Then
                                locationinfoval = locationrowval("location_info")
                                substrlen = locationinfoval.Length
                                ' A path longer than 97 characters keeps its last 97 characters
                                ' behind a "~". For example, 120 characters give pos 23 and a
                                ' 98-character result.
                                If substrlen > 97 Then
                                    pos = substrlen - 97
                                    locationinfoval = locationinfoval.Substring(pos, 97)
                                    locationinfoval = "~" + locationinfoval
                                End If

                                ' The caption and the value are cloned at the same lastrowpos.
                                ' Only then is the position advanced.
                                addLabelClone(Me.Sections(1), Me.locationnameL)
                                addLabelClone(Me.Sections(1), Me.locationname, locationinfoval)
                                lastrowpos += 0.25
                                addHorizLineClone(Me.Sections(1), Me.locationline, lastrowpos)

                                tmplocationinfo = locationrowval("location_info")

                                ' Single quotes in the path are doubled so that the DataTable
                                ' filter expression stays valid. Assets come out in user_tag_ident
                                ' order.
                                For Each assetinfoval In assetds.Tables("q_belmemex_asset_inventory").Select("location_info = '" & Replace(tmplocationinfo, "'", "''") & "' AND lc_health_level_id = '" & tmphlevel & "'", "user_tag_ident")

                                    Try
                                        Dim temptag As String = assetinfoval("user_tag_ident")
                                        ' Only get the @ symbol name for motor id if showing name else show user defined.
                                        If ReportSelection.nameCB.enabled = True Then
                                            Dim ar As DataRow() = SelectedAssets.Tables(("item")).Select("asset_UUID='" & assetinfoval("asset_UUID").ToString & "' and asset_org_site='" & assetinfoval("asset_org_site") & "'")
                                            If ar.Length = 1 Then
                                                If Not ar(0).Item(ReportSelection.nameCB.selectedItem.tag) Is DBNull.Value Then
                                                    temptag = ar(0).Item(ReportSelection.nameCB.selectedItem.tag)
                                                Else
                                                    temptag = ""
                                                End If
                                                motoridH.Text = ReportSelection.nameCB.selectedItem.text
                                            End If
                                        End If

                                        addLabelClone(Me.Sections(1), Me.motorid, temptag)
                                        ' Each numeric value is formatted with the digit count
                                        ' from its *_default_decimal column.
                                        addLabelClone(Me.Sections(1), Me.hp, setToDecimalFormat(assetinfoval("HP"), assetinfoval("HP_default_decimal")))
                                        addLabelClone(Me.Sections(1), Me.voltage, setToDecimalFormat(assetinfoval("Voltage"), assetinfoval("Voltage_default_decimal")))
                                        addLabelClone(Me.Sections(1), Me.fla, setToDecimalFormat(assetinfoval("FLA"), assetinfoval("FLA_default_decimal")))
                                        ' A missing speed prints "N/A" instead of being formatted.
                                        If assetinfoval("Speed") Is DBNull.Value Then
                                            addLabelClone(Me.Sections(1), Me.speed, "N/A")
                                        Else
                                            addLabelClone(Me.Sections(1), Me.speed, setToDecimalFormat(assetinfoval("Speed"), assetinfoval("Speed_default_decimal")))
                                        End If

                                    Catch ex As Exception
                                    End Try

                                    ' Errors in one asset are swallowed above, so the row still
                                    ' advances the position, draws its separator and counts toward
                                    ' progress.
                                    lastrowpos += 0.25
                                    addHorizLineClone(Me.Sections(1), Me.testLine, lastrowpos)

                                    ' Marks the row as written so that the outer and middle loops
                                    ' skip it.
                                    assetinfoval.Item("location_use") = 0

                                    count += 1
                                    ReportSelection.SetProgressbarValue = count

                                    Application.DoEvents()

                                Next

                                ' Adds a quarter-inch gap after each location group.
                                lastrowpos += 0.25
                                linecount += 1

                                ' Same 33-line break as in addHorizLineClone: grow Detail by its
                                ' default height, skip a quarter inch, reset the count and repeat
                                ' the headers.
                                If (linecount >= 33) Then
                                    Try
                                        With Detail
                                            .Height = .Height + defaultdetailheight
                                        End With
                                        lastrowpos += 0.25
                                        linecount = 0
                                        FireDetail()
                                    Catch ex As Exception
                                    End Try

                                End If
                                ' Keeps Detail at least as tall as lastrowpos so that no clone
                                ' lies below its bottom.
                                If lastrowpos > Detail.Height Then
                                    heightdiff = lastrowpos - Detail.Height
                                    With Detail
                                        .Height = .Height + heightdiff
                                    End With
                                End If
                                ' Commits the location_use edits made above.
                                assetds.AcceptChanges()
                            End If
                        Next
                    End If

                    is_empty = False
                Next

            Catch ex As Exception
                ' Rethrown so that forminitialize shows its message and hides the status.
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Copies the template through ReportsUtility.copyLabel, keeps its X, places it at
        ''' lastrowpos and optionally replaces its text. It returns False instead of throwing, and
        ''' the caller must advance lastrowpos.
        ''' </summary>
        Public Function addLabelClone(ByRef section As Section, ByRef somelabel As Label, Optional newtext As String = Nothing, Optional lc_color_code As String = Nothing) As Boolean
            Dim value As Boolean = True
            Dim tmptext As String = ""
            Try
                Dim myLabel As Label = ReportsUtility.copyLabel(somelabel)
                myLabel.Visible = True
                myLabel.Location = New System.Drawing.PointF(myLabel.Location.X, lastrowpos)

                myLabel.Name = myLabel.Name & "BelmeMex" & stupidindex
                stupidindex += 1

                If (Not (newtext Is Nothing)) Then
                    myLabel.Text = newtext
                End If

                section.Controls.Add(myLabel)

            Catch e As Exception
                value = False
            End Try

            Return value

        End Function

        ''' <summary>
        ''' A negative yposition, the default, means lastrowpos. Only Y1 and Y2 are set, so the
        ''' template's X span stays.
        ''' </summary>
        Public Sub addHorizLineClone(ByRef section As Section, ByRef someline As Line, Optional yposition As Double = -1)
            Dim myLine As Line = ReportsUtility.copyLine(someline)

            If (yposition < 0) Then yposition = lastrowpos
            myLine.Y1 = yposition
            myLine.Y2 = yposition
            myLine.Visible = True
            'Just continue the numbering
            myLine.Name = myLine.Name & "BelmeMex" & stupidindex
            stupidindex += 1
            section.Controls.Add(myLine)

            ' Every separator counts as a line. At 33 the call to FireDetail re-enters this method
            ' once with linecount at 0, so it does not recurse further.
            linecount += 1

            If (linecount >= 33) Then
                Try
                    With Detail
                        .Height = .Height + defaultdetailheight
                    End With
                    lastrowpos += 0.25
                    linecount = 0
                    FireDetail()
                Catch e As Exception
                End Try

            End If
            ' Example: a Detail height of 8 and a lastrowpos of 8.5 give a heightdiff of 0.5 and a
            ' height of 8.5.
            If lastrowpos > Detail.Height Then
                heightdiff = lastrowpos - Detail.Height
                With Detail
                    .Height = .Height + heightdiff
                End With
            End If

        End Sub

        ''' <summary>
        ''' Repeats the five column headers at lastrowpos, then a thick line a quarter inch below.
        ''' It ends with linecount at 2 and lastrowpos half an inch past the header's top.
        ''' </summary>
        Public Sub FireDetail()
            addJustLabelClone(Me.Sections(1), Me.motoridH)
            addJustLabelClone(Me.Sections(1), Me.hpH)
            addJustLabelClone(Me.Sections(1), Me.voltageH)
            addJustLabelClone(Me.Sections(1), Me.flaH)
            addJustLabelClone(Me.Sections(1), Me.speedH)

            lastrowpos += 0.25
            addHorizLineClone(Me.Sections(1), Me.Line3, lastrowpos)

            linecount += 1
            lastrowpos += 0.25
        End Sub

        ''' <summary>
        ''' Like addLabelClone, but it keeps the template's text and name unchanged.
        ''' </summary>
        Public Function addJustLabelClone(ByRef section As Section, ByRef somelabel As Label) As Boolean
            Dim value As Boolean = True
            Try
                Dim myLabel As Label = ReportsUtility.copyLabel(somelabel)
                myLabel.Visible = True
                myLabel.Location = New System.Drawing.PointF(myLabel.Location.X, lastrowpos)

                section.Controls.Add(myLabel)

            Catch e As Exception
                value = False
            End Try
            Return value

        End Function

        ''' <summary>
        ''' Parses as Single and formats with decimal_point digits using the current culture's
        ''' separators; for example, "12.345" with 1 gives "12.3". Text that does not parse comes
        ''' back unchanged.
        ''' </summary>
        Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String
            Try
                Dim tmpdata_value As Single = Single.Parse(data_value)
                Return FormatNumber(tmpdata_value, decimal_point)
            Catch e As Exception
                Return data_value
            End Try
        End Function


        Public Function addlocationinfotoDs(ByVal asset_inventory_dataset As DataSet) As DataSet
            Dim tmpds As DataSet
            Dim tmpds_site_children_and_assets As DataSet
            Dim tmpds_segment_site_locations As DataSet
            Dim tmpds_logon_site_children_list As DataSet = ui.activeSelection.belmemexLogonSiteList.copy
            Dim tmpDR_logon_site_children_list As DataRow
            Dim agent_name As String = ""
            Dim parent_site_row() As DataRow
            Dim site_code As String = ""
            Dim tmpdrowval As DataRow
            Dim tmplocation_info As String = ""
            Dim tmpUUID As String = ""
            Dim tmpsite_code As String = ""

            ' Both columns are added untyped. addAsset compares location_use with 1 and sets it to
            ' 0 through late-bound conversion.
            asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Columns.Add("location_info")
            asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Columns.Add("location_use")
            asset_inventory_dataset.AcceptChanges()

            Try

                ' Only the first row's segment_site in sorted order is used. Both site lists below
                ' are fetched once for that site and reused for every row. An empty table throws
                ' here, and the exception is rethrown.
                parent_site_row = asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Select("", "segment_site")
                site_code = parent_site_row(0)("segment_site")

                tmpds_site_children_and_assets = pdo.getSiteSegmentChildrenList(site_code)
                tmpds_segment_site_locations = pdo.getSiteAssetAndSegment(site_code)

                For Each tmpdrowval In asset_inventory_dataset.Tables("q_belmemex_asset_inventory").Rows
                    tmpUUID = tmpdrowval("asset_UUID").ToString
                    tmpsite_code = tmpdrowval("segment_site")
                    agent_name = ""
                    ' All dates display on the correct asset(agent) no matter what user is running the report:
                    ' finds the selected asset(agent) that is on the same site as the selected segment location.
                    For Each tmpDR_logon_site_children_list In tmpds_logon_site_children_list.Tables("q_belmemex_agent_on_site_list").Select("site_code = '" & tmpsite_code & "'")
                        agent_name = tmpDR_logon_site_children_list("user_tag_ident")
                    Next
                    tmplocation_info = General.findassetpathfrom(tmpUUID, agent_name, tmpds_site_children_and_assets, tmpds_segment_site_locations, "string")
                    ' If this assignment fails, the row keeps empty location values and the report
                    ' goes on.
                    Try
                        tmpdrowval("location_info") = tmplocation_info
                        tmpdrowval("location_use") = 1
                    Catch ex As Exception
                        ' Not critical to success the report if an error occurs.
                    End Try
                Next
            Catch ex As Exception
                Throw
            End Try

            ' The caller gets a copy. The input DataSet, passed by reference, is left empty.
            tmpds = asset_inventory_dataset.Copy
            asset_inventory_dataset.Clear()
            tmpds.AcceptChanges()
            Return tmpds
        End Function


        ''' <summary>
        ''' Color is applied only when a code is given and ShowColor is on. The integer from
        ''' convertRGBStringToInteger is read as a Win32 color value, and the text is set to black.
        ''' </summary>
        Public Function addJustLabelClonewithColors(ByRef section As Section, ByRef somelabel As Label, Optional lc_color_code As String = Nothing) As Boolean
            Dim value As Boolean = True
            Try
                Dim tmpcolorname As Integer
                Dim myLabel As Label = ReportsUtility.copyLabel(somelabel)

                myLabel.Visible = True
                myLabel.Location = New System.Drawing.PointF(myLabel.Location.X, lastrowpos)
                If Not lc_color_code Is Nothing And ShowColor Then
                    tmpcolorname = General.convertRGBStringToInteger(lc_color_code)
                    myLabel.BackColor = System.Drawing.ColorTranslator.FromWin32(tmpcolorname)
                    myLabel.ForeColor = System.Drawing.Color.Black
                End If

                section.Controls.Add(myLabel)


            Catch e As Exception
                value = False
            End Try
            Return value

        End Function
    End Class
End Namespace

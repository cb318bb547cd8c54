' Builds a landscape ActiveReports section report that lists, for each selected asset and asset
' section, the last PI test's date, test voltage, duration, PI and DA values, and the baseline
' date and voltage. forminitialize gathers the data from pdo in chunks and builds Alert Alarm rows
' for each asset with BuildAADataset. It then hands each asset to addAsset, which calls addSection
' for each section, which calls addTestWithAA for each test event. Every drawn value is a copy of
' a hidden Detail template control, placed at the vertical cursor lastrowpos, and the helpers grow
' Detail.Height as that cursor moves down. addSection sets testDS and getbaselineinfo before
' addTestWithAA and addLabelClone read them, so that call order must hold.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports belmemex.util

Namespace belmemex.report
Public Class PIDASummaryReport
    Inherits BaseReport

    Protected first_record_empty As Boolean = True
    ''' <summary>
    ''' Vertical cursor, in inches within the Detail section, where the next row of clones is
    ''' placed. Each drawn row moves it down 0.25, and forminitialize trims Detail to it at the end.
    ''' </summary>
    Protected lastrowpos As Double = 0

    ''' <summary>
    ''' Selected assets, read from its "item" table. forminitialize deletes the rows of assets that
    ''' draw nothing, or clears them all when there is no last-test data, so afterwards it holds
    ''' only the reported assets.
    ''' </summary>
    Public selection As System.Data.DataSet = Nothing
    ''' <summary>
    ''' Measurement-location type ids matched against belmemex_mloc_type_id in the lookup helpers.
    ''' </summary>
    Public Const PI_MLOC = 56
    Public Const DA_MLOC = 24
    ''' <summary>
    ''' Test id passed to LastTestReportData and to each pdo query made in this report.
    ''' </summary>
    Public Const PI_ID = 2
    ''' <summary>
    ''' The test voltage and duration types are looked up in the numeric data rather than in
    ''' AABatchData. The voltage type also supplies the baseline date in addTestWithAA.
    ''' </summary>
    Public Const TEST_VOLT_MLOC = 71
    Public Const TEST_DURATION_MLOC = 89
    ''' <summary>
    ''' Counter appended to each clone's name so that every added control gets a distinct name. It
    ''' only grows.
    ''' </summary>
    Protected stupidindex As Integer = 0
    ''' <summary>
    ''' Designer Detail height (6.0), captured in forminitialize before any drawing. Each growth
    ''' step for Detail adds this amount.
    ''' </summary>
    Protected defaultdetailheight As Double = 0
    ''' <summary>
    ''' Declared without a type, so pdo and ui are Object and their members are resolved at run
    ''' time. pdo serves every data query, and ui supplies the chunk size and the date format.
    ''' </summary>
    Public pdo
    Public ui
    ''' <summary>
    ''' When True, labels given a colour code get it as their background. When False, labels get an
    ''' " (Alert)" or " (Alarm)" suffix from the severity rank instead.
    ''' </summary>
    Public ShowColor As Boolean
    Private assetcount As Integer = 0
    Private selectionDScount As Integer = 0
    ''' <summary>
    ''' Baseline data for the section's asset. addSection fetches it again for each test event, and
    ''' addTestWithAA reads its numeric table for the baseline date and voltage.
    ''' </summary>
    Public getbaselineinfo As DataSet
    ''' <summary>
    ''' Alert Alarm and numeric rows of the test event being drawn. addLabelClone reads it for the
    ''' severity suffix, so it must be set before that test's labels are cloned.
    ''' </summary>
    Private testDS As DataSet
    ''' <summary>
    ''' Maximum number of rows per chunk for pdo calls. It is taken from ui before splitDS runs.
    ''' </summary>
    Private pdoSplitSize As Integer
    Private splitSelection() As DataSet
    Public selmotorsRB As Boolean
    Public seldatesRB As Boolean
    Public alldatesRB As Boolean
    Public fromDTP As Date
    Public toDTP As Date
    ''' <summary>
    ''' Event data from LastTestReportData, into which forminitialize merges the numeric and scalar
    ''' data of every chunk.
    ''' </summary>
    Public ds As DataSet

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent because it works on the controls of the three sections,
        ' which exist only once the designer code has built them.
        ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
    End Sub

#Region "ActiveReports Designer generated code"
    ''' <summary>
    ''' InitializeComponent adds these in the order PageHeader, Detail, PageFooter, so Sections(1)
    ''' is Detail. All the drawing code writes its clones there.
    ''' </summary>
    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing

    Private summaryL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private submitterL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private submitter As GrapeCity.ActiveReports.SectionReportModel.Label
    Private descL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private desc As GrapeCity.ActiveReports.SectionReportModel.Label
    Private rptdateL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private rptdate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line

    Private baselinedateL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private baselinevoltageH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lasttestdateH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private PIH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private DAH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private durationH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private testvoltageH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line3 As GrapeCity.ActiveReports.SectionReportModel.Line

    ''' <summary>
    ''' The Detail controls are hidden templates and are never shown themselves. Their copies take
    ''' Left, width and style from them, while the vertical position comes from lastrowpos.
    ''' </summary>
    Private motoridL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private motorid As GrapeCity.ActiveReports.SectionReportModel.Label
    Private assetLine As GrapeCity.ActiveReports.SectionReportModel.Line
    Private motorsecL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private motorsec As GrapeCity.ActiveReports.SectionReportModel.Label
    Private sectionLine As GrapeCity.ActiveReports.SectionReportModel.Line
    Private baselinedate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private baselinevoltage As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lasttestdate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private PI As GrapeCity.ActiveReports.SectionReportModel.Label
    Private DA As GrapeCity.ActiveReports.SectionReportModel.Label
    Private testLine As GrapeCity.ActiveReports.SectionReportModel.Line
    Private testvoltage As GrapeCity.ActiveReports.SectionReportModel.Label
    Private duration As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GrapeCity.ActiveReports.SectionReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.summaryL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.submitterL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.submitter = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.descL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.desc = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.rptdateL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.rptdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.baselinedateL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.baselinevoltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lasttestdateH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PIH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.DAH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.durationH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.testvoltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.motoridL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.motorid = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.assetLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.motorsecL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.motorsec = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.sectionLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.baselinedate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.baselinevoltage = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lasttestdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PI = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.DA = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.testLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.testvoltage = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.duration = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submitterL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.descL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.desc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rptdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.baselinedateL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.baselinevoltageH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lasttestdateH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PIH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DAH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.durationH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testvoltageH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motoridL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorsecL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.motorsec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.baselinedate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.baselinevoltage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lasttestdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testvoltage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.duration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.motoridL, Me.motorid, Me.assetLine, Me.motorsecL, Me.motorsec, Me.sectionLine, Me.baselinedate, Me.baselinevoltage, Me.lasttestdate, Me.PI, Me.DA, Me.testLine, Me.testvoltage, Me.duration})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.summaryL, Me.submitterL, Me.submitter, Me.descL, Me.desc, Me.rptdateL, Me.rptdate, Me.Line1, Me.Line2, Me.baselinedateL, Me.baselinevoltageH, Me.lasttestdateH, Me.PIH, Me.DAH, Me.durationH, Me.testvoltageH, Me.Line3})
        Me.PageHeader.Height = 1.759722!
        Me.PageHeader.Name = "PageHeader"
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label42, Me.Label43})
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'summaryL
        '
        Me.summaryL.Height = 0.375!
        Me.summaryL.HyperLink = Nothing
        Me.summaryL.Left = 0.0!
        Me.summaryL.Name = "summaryL"
        Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
        Me.summaryL.Text = "Polarization Index and Dielectric Absorption Summary Report"
        Me.summaryL.Top = 0.063!
        Me.summaryL.Width = 9.719486!
        '
        'submitterL
        '
        Me.submitterL.Height = 0.2017638!
        Me.submitterL.HyperLink = Nothing
        Me.submitterL.Left = 0.0!
        Me.submitterL.Name = "submitterL"
        Me.submitterL.Style = ""
        Me.submitterL.Text = "Submitted By:"
        Me.submitterL.Top = 0.438!
        Me.submitterL.Width = 3.174213!
        '
        'submitter
        '
        Me.submitter.Height = 0.2357362!
        Me.submitter.HyperLink = Nothing
        Me.submitter.Left = 0.02460628!
        Me.submitter.Name = "submitter"
        Me.submitter.Style = "white-space: nowrap"
        Me.submitter.Text = ""
        Me.submitter.Top = 0.6643701!
        Me.submitter.Width = 3.149606!
        '
        'descL
        '
        Me.descL.Height = 0.2263701!
        Me.descL.HyperLink = Nothing
        Me.descL.Left = 3.444882!
        Me.descL.Name = "descL"
        Me.descL.Style = ""
        Me.descL.Text = "Description:"
        Me.descL.Top = 0.438!
        Me.descL.Width = 3.149606!
        '
        'desc
        '
        Me.desc.Height = 0.2111299!
        Me.desc.HyperLink = Nothing
        Me.desc.Left = 3.469488!
        Me.desc.Name = "desc"
        Me.desc.Style = "white-space: nowrap"
        Me.desc.Text = ""
        Me.desc.Top = 0.6889763!
        Me.desc.Width = 3.100394!
        '
        'rptdateL
        '
        Me.rptdateL.Height = 0.2509764!
        Me.rptdateL.HyperLink = Nothing
        Me.rptdateL.Left = 7.062007!
        Me.rptdateL.Name = "rptdateL"
        Me.rptdateL.Style = ""
        Me.rptdateL.Text = "Date:"
        Me.rptdateL.Top = 0.438!
        Me.rptdateL.Width = 2.386812!
        '
        'rptdate
        '
        Me.rptdate.Height = 0.1870236!
        Me.rptdate.HyperLink = Nothing
        Me.rptdate.Left = 7.086611!
        Me.rptdate.Name = "rptdate"
        Me.rptdate.Style = "white-space: nowrap"
        Me.rptdate.Text = ""
        Me.rptdate.Top = 0.6889763!
        Me.rptdate.Width = 2.600886!
        '
        'Line1
        '
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 4.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.0375!
        Me.Line1.Width = 9.6875!
        Me.Line1.X1 = 0.0!
        Me.Line1.X2 = 9.6875!
        Me.Line1.Y1 = 0.0375!
        Me.Line1.Y2 = 0.0375!
        '
        'Line2
        '
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0.0!
        Me.Line2.LineWeight = 4.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.938!
        Me.Line2.Width = 9.688!
        Me.Line2.X1 = 0.0!
        Me.Line2.X2 = 9.688!
        Me.Line2.Y1 = 0.938!
        Me.Line2.Y2 = 0.938!
        '
        'baselinedateL
        '
        Me.baselinedateL.Height = 0.7874014!
        Me.baselinedateL.HyperLink = Nothing
        Me.baselinedateL.Left = 0.6889763!
        Me.baselinedateL.Name = "baselinedateL"
        Me.baselinedateL.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.baselinedateL.Text = "PI Baseline Date"
        Me.baselinedateL.Top = 0.9596459!
        Me.baselinedateL.Width = 1.375!
        '
        'baselinevoltageH
        '
        Me.baselinevoltageH.Height = 0.7874014!
        Me.baselinevoltageH.HyperLink = Nothing
        Me.baselinevoltageH.Left = 2.095226!
        Me.baselinevoltageH.Name = "baselinevoltageH"
        Me.baselinevoltageH.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.baselinevoltageH.Text = "Baseline Voltage"
        Me.baselinevoltageH.Top = 0.9596459!
        Me.baselinevoltageH.Width = 1.5625!
        '
        'lasttestdateH
        '
        Me.lasttestdateH.Height = 0.7874014!
        Me.lasttestdateH.HyperLink = Nothing
        Me.lasttestdateH.Left = 3.657726!
        Me.lasttestdateH.Name = "lasttestdateH"
        Me.lasttestdateH.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.lasttestdateH.Text = "Last Test Date"
        Me.lasttestdateH.Top = 0.9596459!
        Me.lasttestdateH.Width = 1.5!
        '
        'PIH
        '
        Me.PIH.Height = 0.7874014!
        Me.PIH.HyperLink = Nothing
        Me.PIH.Left = 5.188976!
        Me.PIH.Name = "PIH"
        Me.PIH.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.PIH.Text = "PI (Alert Alarm)"
        Me.PIH.Top = 0.9596459!
        Me.PIH.Width = 0.917!
        '
        'DAH
        '
        Me.DAH.Height = 0.7874014!
        Me.DAH.HyperLink = Nothing
        Me.DAH.Left = 6.126475!
        Me.DAH.Name = "DAH"
        Me.DAH.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.DAH.Text = "DA (Alert Alarm)"
        Me.DAH.Top = 0.9596459!
        Me.DAH.Width = 0.916666!
        '
        'durationH
        '
        Me.durationH.Height = 0.7874014!
        Me.durationH.HyperLink = Nothing
        Me.durationH.Left = 7.063979!
        Me.durationH.Name = "durationH"
        Me.durationH.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.durationH.Text = "Duration"
        Me.durationH.Top = 0.9596459!
        Me.durationH.Width = 1.125!
        '
        'testvoltageH
        '
        Me.testvoltageH.Height = 0.7874014!
        Me.testvoltageH.HyperLink = Nothing
        Me.testvoltageH.Left = 8.188972!
        Me.testvoltageH.Name = "testvoltageH"
        Me.testvoltageH.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.testvoltageH.Text = "Test Voltage"
        Me.testvoltageH.Top = 0.9596459!
        Me.testvoltageH.Width = 1.125!
        '
        'Line3
        '
        Me.Line3.Height = 0.0!
        Me.Line3.Left = 0.0!
        Me.Line3.LineWeight = 3.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 1.747047!
        Me.Line3.Width = 9.688!
        Me.Line3.X1 = 0.0!
        Me.Line3.X2 = 9.688!
        Me.Line3.Y1 = 1.747047!
        Me.Line3.Y2 = 1.747047!
        '
        'motoridL
        '
        Me.motoridL.Height = 0.25!
        Me.motoridL.HyperLink = Nothing
        Me.motoridL.Left = 0.0492126!
        Me.motoridL.Name = "motoridL"
        Me.motoridL.Style = "font-size: 10.2pt; font-weight: bold"
        Me.motoridL.Text = "Asset:"
        Me.motoridL.Top = 0.007874187!
        Me.motoridL.Visible = False
        Me.motoridL.Width = 1.476378!
        '
        'motorid
        '
        Me.motorid.Height = 0.25!
        Me.motorid.HyperLink = Nothing
        Me.motorid.Left = 1.52559!
        Me.motorid.Name = "motorid"
        Me.motorid.Style = "font-size: 10.2pt; font-weight: normal; white-space: nowrap"
        Me.motorid.Text = ""
        Me.motorid.Top = 0.007874187!
        Me.motorid.Visible = False
        Me.motorid.Width = 4.59941!
        '
        'assetLine
        '
        Me.assetLine.Height = 0.0!
        Me.assetLine.Left = 0.0625!
        Me.assetLine.LineWeight = 1.0!
        Me.assetLine.Name = "assetLine"
        Me.assetLine.Top = 0.2578741!
        Me.assetLine.Visible = False
        Me.assetLine.Width = 4.5!
        Me.assetLine.X1 = 0.0625!
        Me.assetLine.X2 = 4.5625!
        Me.assetLine.Y1 = 0.2578741!
        Me.assetLine.Y2 = 0.2578741!
        '
        'motorsecL
        '
        Me.motorsecL.Height = 0.25!
        Me.motorsecL.HyperLink = Nothing
        Me.motorsecL.Left = 0.6889763!
        Me.motorsecL.Name = "motorsecL"
        Me.motorsecL.Style = "font-size: 10.2pt; font-weight: bold"
        Me.motorsecL.Text = "Asset Section:"
        Me.motorsecL.Top = 0.2706693!
        Me.motorsecL.Visible = False
        Me.motorsecL.Width = 1.839181!
        '
        'motorsec
        '
        Me.motorsec.Height = 0.25!
        Me.motorsec.HyperLink = Nothing
        Me.motorsec.Left = 2.534449!
        Me.motorsec.Name = "motorsec"
        Me.motorsec.Style = "font-size: 10.2pt; font-weight: normal; white-space: nowrap"
        Me.motorsec.Text = ""
        Me.motorsec.Top = 0.246063!
        Me.motorsec.Visible = False
        Me.motorsec.Width = 3.063!
        '
        'sectionLine
        '
        Me.sectionLine.Height = 0.0!
        Me.sectionLine.Left = 0.8125!
        Me.sectionLine.LineWeight = 1.0!
        Me.sectionLine.Name = "sectionLine"
        Me.sectionLine.Top = 0.507875!
        Me.sectionLine.Visible = False
        Me.sectionLine.Width = 4.166999!
        Me.sectionLine.X1 = 0.8125!
        Me.sectionLine.X2 = 4.979499!
        Me.sectionLine.Y1 = 0.507875!
        Me.sectionLine.Y2 = 0.507875!
        '
        'baselinedate
        '
        Me.baselinedate.Height = 0.25!
        Me.baselinedate.HyperLink = Nothing
        Me.baselinedate.Left = 0.6877502!
        Me.baselinedate.MultiLine = False
        Me.baselinedate.Name = "baselinedate"
        Me.baselinedate.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middl" &
    "e; white-space: nowrap"
        Me.baselinedate.Text = ""
        Me.baselinedate.Top = 0.507875!
        Me.baselinedate.Visible = False
        Me.baselinedate.Width = 1.375!
        '
        'baselinevoltage
        '
        Me.baselinevoltage.Height = 0.25!
        Me.baselinevoltage.HyperLink = Nothing
        Me.baselinevoltage.Left = 2.09375!
        Me.baselinevoltage.Name = "baselinevoltage"
        Me.baselinevoltage.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middl" &
    "e; white-space: nowrap"
        Me.baselinevoltage.Text = ""
        Me.baselinevoltage.Top = 0.507875!
        Me.baselinevoltage.Visible = False
        Me.baselinevoltage.Width = 1.5625!
        '
        'lasttestdate
        '
        Me.lasttestdate.Height = 0.25!
        Me.lasttestdate.HyperLink = Nothing
        Me.lasttestdate.Left = 3.65625!
        Me.lasttestdate.Name = "lasttestdate"
        Me.lasttestdate.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middl" &
    "e; white-space: nowrap"
        Me.lasttestdate.Text = ""
        Me.lasttestdate.Top = 0.507875!
        Me.lasttestdate.Visible = False
        Me.lasttestdate.Width = 1.5!
        '
        'PI
        '
        Me.PI.Height = 0.25!
        Me.PI.HyperLink = Nothing
        Me.PI.Left = 5.1875!
        Me.PI.Name = "PI"
        Me.PI.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
        Me.PI.Text = ""
        Me.PI.Top = 0.507875!
        Me.PI.Visible = False
        Me.PI.Width = 0.917!
        '
        'DA
        '
        Me.DA.Height = 0.25!
        Me.DA.HyperLink = Nothing
        Me.DA.Left = 6.125!
        Me.DA.Name = "DA"
        Me.DA.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
        Me.DA.Text = ""
        Me.DA.Top = 0.507875!
        Me.DA.Visible = False
        Me.DA.Width = 0.917!
        '
        'testLine
        '
        Me.testLine.Height = 0.0!
        Me.testLine.Left = 0.6875!
        Me.testLine.LineWeight = 1.0!
        Me.testLine.Name = "testLine"
        Me.testLine.Top = 0.7578743!
        Me.testLine.Visible = False
        Me.testLine.Width = 8.98!
        Me.testLine.X1 = 0.6875!
        Me.testLine.X2 = 9.6675!
        Me.testLine.Y1 = 0.7578743!
        Me.testLine.Y2 = 0.7578743!
        '
        'testvoltage
        '
        Me.testvoltage.Height = 0.25!
        Me.testvoltage.HyperLink = Nothing
        Me.testvoltage.Left = 8.1875!
        Me.testvoltage.MultiLine = False
        Me.testvoltage.Name = "testvoltage"
        Me.testvoltage.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
        Me.testvoltage.Text = ""
        Me.testvoltage.Top = 0.507875!
        Me.testvoltage.Visible = False
        Me.testvoltage.Width = 1.125!
        '
        'duration
        '
        Me.duration.Height = 0.25!
        Me.duration.HyperLink = Nothing
        Me.duration.Left = 7.0625!
        Me.duration.Name = "duration"
        Me.duration.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
        Me.duration.Text = ""
        Me.duration.Top = 0.507875!
        Me.duration.Visible = False
        Me.duration.Width = 1.125!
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
        'PIDASummaryReport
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
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submitterL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.descL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.desc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rptdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.baselinedateL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.baselinevoltageH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lasttestdateH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PIH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DAH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.durationH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testvoltageH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motoridL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorsecL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.motorsec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.baselinedate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.baselinevoltage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lasttestdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testvoltage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.duration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
#End Region

    ''' <summary>
    ''' Wrapper over selection. addAsset reads the user-chosen name column through it.
    ''' </summary>
    Public Property SelectedAssets() As DataSet
        Get
            Return selection
        End Get
        Set(value As DataSet)
            selection = value
        End Set
    End Property

    ''' <summary>
    ''' Gathers the last PI tests of the selected assets (with their scalar and numeric values and the
    ''' baseline tests), has the Alert Alarm component rate them, and draws each asset with its sections.
    ''' Assets with nothing to report are dropped from the selection.
    ''' </summary>
    Public Sub forminitialize(ByVal username As String, ByVal desc As String, ByVal thisrptdate As String)
        ' Receives the events returned by getlasttestevent with the True flag, plus their scalar
        ' data. BuildAADataset matches them by section as baseline tests.
        Dim yearEnd As DataSet = Nothing
        ' Measurement-location types requested from pdo for both the numeric and the scalar data.
        Dim mloclist As New ArrayList({PI_MLOC, DA_MLOC, TEST_VOLT_MLOC, TEST_DURATION_MLOC})

        ReportSelection.ShowStatus = True
        Try
            ReportSelection.SetStatusText = MultiLang.Translate("Gathering Report Data...")
            ' Without a valid item table nothing is drawn, so lastrowpos stays 0 and the trim
            ' below cuts Detail from 6.0 to 0.
            If General.isValidDatatable(selection, "item") Then
                defaultdetailheight = Detail.Height
                submitter.Text = username
                Me.desc.Text = desc
                rptdate.Text = thisrptdate

                Dim data As New LastTestReportData(pdo, ui, selection, {PI_ID}, seldatesRB, fromDTP, toDTP)
                ds = data.Events

                ' The event data is split into chunks of this size. If splitting fails, a copy of
                ' ds becomes the single chunk, so the merges into ds inside the loop leave that
                ' chunk unchanged.
                pdoSplitSize = ui.activeselection.pdoDSCallSize
                splitSelection = splitDS(ds)
                If splitSelection Is Nothing Then splitSelection = New DataSet() {ds.Copy}
                yearEnd = New DataSet
                ' Slots that splitDS leaves Nothing, such as its spare last slot, are skipped.
                For idx As Integer = 0 To splitSelection.GetUpperBound(0)
                    If splitSelection(idx) Is Nothing Then Continue For
                    ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), PI_ID, mloclist))
                    ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), PI_ID, mloclist))
                    yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), PI_ID, True))
                Next
                ' Scalar data for the baseline events is fetched once, after all chunks have been
                ' merged.
                yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, PI_ID, mloclist))

                ReportSelection.SetStatusText = MultiLang.Translate("Creating report...")
                ReportSelection.SetProgressbarMaxValue = selection.Tables("item").Rows.Count

                ' When no last-test events came back, every asset row is removed, so the selection
                ' ends empty.
                If General.isValidDatatable(ds, "q_belmemex_last_test_event") Then
                    selectionDScount = selection.Tables("item").Rows.Count
                    ' Select returns a name-sorted array snapshot, so row.Delete inside the loop
                    ' does not disturb the iteration. Deleted rows stay marked until
                    ' AcceptChanges.
                    For Each row As DataRow In selection.Tables("item").Select("", "name ASC")
                        ' Alert Alarm rows for this asset only, including baseline values. The
                        ' result is Nothing if building them threw.
                        Dim testds As DataSet = BuildAADataset(ds, yearEnd, row("asset_org_site"), row("asset_UUID").ToString)
                        Dim AssetDS As DataSet = data.AssetData(row, ds, testds)

                        assetcount += 1
                        ' An asset without last-test rows draws nothing and leaves the selection.
                        If addAsset(AssetDS) = False Then row.Delete()
                        ' Counts every processed asset, including dropped ones, so the progress
                        ' bar reaches the item row count.
                        count += 1
                        ReportSelection.SetProgressbarValue = count
                    Next
                Else
                    selection.Tables("item").Rows.Clear()
                End If
                ' Commits the row deletions so that the dropped assets leave the item table.
                selection.AcceptChanges()
            End If
            ' Trims Detail down to the last drawn row, so the rows do not run onto an empty page.
            If Detail.Height > lastrowpos Then Detail.Height = lastrowpos
        Catch ex As Exception
            ' Any exception while gathering or drawing ends in the no-results message. The status
            ' display is hidden again after the Try in either case.
            ReportSelection.ShowStatus = False
            MsgBox(MultiLang.Translate("No results to display for the PI DA Summary Report!"))
        End Try
        ReportSelection.ShowStatus = False
    End Sub

    ''' <summary>
    ''' Cuts Tables(0) into chunks of pdoSplitSize rows. For 250 rows and a size of 100,
    ''' nextrowcount is 3 and the array runs 0..3. Rows 0–99, 100–199 and 200–249 land in slots 0, 1
    ''' and 2, and slot 3 stays Nothing.
    ''' </summary>
    Private Function splitDS(ByRef preSplitDS As DataSet) As DataSet()
        Dim returnds(), nextds() As DataSet
        ' A pdoSplitSize of zero makes the division non-finite, and the conversion to Integer then
        ' throws before the Try. That exception reaches the Catch in forminitialize.
        Dim nextrowcount As Integer = Math.Floor(preSplitDS.Tables(0).Rows.Count / pdoSplitSize) + 1
        ReDim returnds(nextrowcount)
        Dim index As Integer = 0
        Try
            Dim rownum As Integer
            For rownum = 0 To preSplitDS.Tables(0).Rows.Count - 1
                index = Math.Floor(rownum / pdoSplitSize)
                If (rownum Mod pdoSplitSize) = 0 Then
                    ' A new chunk starts at each multiple of the size. Clone copies only the
                    ' schema, so rows arrive through ImportRow, and tables other than Tables(0)
                    ' stay empty in every chunk.
                    returnds(index) = preSplitDS.Clone
                End If
                returnds(index).Tables(0).ImportRow(preSplitDS.Tables(0).Rows(rownum))
            Next
            Dim dsloop As Integer
            ' Runs up to the upper bound nextrowcount inclusive, skipping slots that were never
            ' filled.
            For dsloop = 0 To nextrowcount
                If returnds(dsloop) IsNot Nothing Then
                    returnds(dsloop).AcceptChanges()
                End If
            Next
        Catch ex As Exception
            Dim Lerror As String = "a"
            ' Any failure returns Nothing, and forminitialize then falls back to a single copy of
            ' the whole data set.
            Return Nothing
        End Try
        Return returnds
    End Function


    ''' <summary>
    ''' Builds one AABatchData row for each scalar row of each last-test event of one asset. Each
    ''' row is tagged with the event's section and, where found, the section's baseline value.
    ''' Returns Nothing if anything throws.
    ''' </summary>
    Private Function BuildAADataset(ByVal ds As DataSet, ByVal dsBaseLineTests As DataSet, ByVal asset_org_site As String, ByVal asset_UUID As String) As DataSet
        Dim return_ds As DataSet
        Try
            return_ds = BelmemexDataset.GetAlarmDataset()
            Dim dr, atr, dr_prev As DataRow
            Dim speed_rows() As DataRow
            Dim one_row() As DataRow

            Dim events_rows() As DataRow = ds.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "'")
            For Each dr In events_rows
                ' get all datavalues for this event
                ' get the rows for the speeds for this single event
                speed_rows = ds.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and gmt_event = '" & dr("gmt_event") & "'")
                ' Baseline events of the same asset and section. Only the first match is used
                ' below.
                one_row = dsBaseLineTests.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_as_sect_id = '" & dr("belmemex_as_sect_id") & "'")

                For Each dr_prev In speed_rows
                    atr = return_ds.Tables("AABatchData").NewRow

                    atr("asset_org_site") = dr_prev("asset_org_site")
                    atr("asset_UUID") = dr_prev("asset_UUID").ToString
                    atr("belmemex_mloc_id") = dr_prev("belmemex_mloc_id")
                    atr("belmemex_mloc_type_id") = dr_prev("belmemex_mloc_type_id")
                    atr("data_value") = dr_prev("data_value")
                    atr("data_status") = dr_prev("lc_status")
                    ' Severity stays DBNull here. getseverityrankUsingMloc later reads
                    ' severity_rank from this table.
                    atr("severity_rank") = DBNull.Value
                    ' The display label starts as the raw data value.
                    ' getDisplayValueUsingMlocwithoutlabel formats it only when data_status is
                    ' "0".
                    atr("Display_label") = dr_prev("data_value")
                    atr("belmemex_ml_name") = dr_prev("belmemex_ml_name") ' mloc
                    atr("belmemex_eu_name") = dr_prev("belmemex_eu_name") ' engineering unit
                    atr("Precision") = dr_prev("decimal_point")
                    atr("belmemex_as_sect_id") = dr("belmemex_as_sect_id")
                    If one_row.Length > 0 Then

                        ' Baseline columns are filled only when the baseline event differs from
                        ' this value's event and the baseline has a scalar row of the same type.
                        ' Otherwise they stay unset.
                        If one_row(0)("gmt_event") <> dr_prev("gmt_event") Then
                            Dim baselinetests As DataRow() = dsBaseLineTests.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_mloc_type_id = '" & dr_prev("belmemex_mloc_type_id") & "' and gmt_event = '" & one_row(0)("gmt_event") & "'")
                            If baselinetests.Length > 0 Then
                                atr("baseline_value") = baselinetests(0)("data_value")
                                atr("baseline_status") = baselinetests(0)("lc_status")
                                atr("baseline_display_label") = baselinetests(0)("data_value")
                            End If
                        End If
                    End If
                    atr("gmt_event") = dr_prev("gmt_event")
                    ' gmt_event comes from the scalar row, but the display date comes from the
                    ' event row, so addTestWithAA shows the event's date.
                    atr("display_gmt_event") = dr("display_gmt_event")

                    return_ds.Tables("AABatchData").Rows.Add(atr)
                Next
            Next
            Return return_ds
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Draws one asset: its name row with an underline, then each section through addSection.
    ''' Returns False, drawing nothing, when either the scalar or the event table is missing or
    ''' empty, and forminitialize then drops the asset from the selection.
    ''' </summary>
    Public Function addAsset(ByRef assetds As DataSet) As Boolean

        'With this table - one row represents the most recent event for an AA motor section
        If Not (General.isValidDatatable(assetds, "q_belmemex_last_test_scalar_data") And General.isValidDatatable(assetds, "q_belmemex_last_test_event")) Then
            Return False
        End If
        ' Only assets after the first get a 0.25 gap above them. The gap also counts as a row
        ' toward the next growth step.
        If firedetailspace = True Then
            firedetailspace = False
        ElseIf firedetailspace = False Then
            lastrowpos += 0.25
            linecount += 1

            ' After 20 counted rows, Detail grows by defaultdetailheight, for example from 6.0 to
            ' 12.0, and the counter restarts.
            If linecount >= 20 Then

                Try
                    Detail.Height = Detail.Height + defaultdetailheight

                    lastrowpos += 0

                    linecount = 0

                Catch ex As Exception

                End Try
            End If
            ' Makes sure Detail is at least as tall as the cursor. With lastrowpos 12.25 and
            ' height 12.0, Detail grows by 0.25.
            If lastrowpos > Detail.Height Then

                heightdiff = lastrowpos - Detail.Height
                Detail.Height = Detail.Height + heightdiff
            End If
        End If

        ' The default name is asset_name from the first scalar row. A name column chosen in nameCB
        ' replaces it, and a DBNull in that column gives an empty name.
        Dim atext As String = assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_name")
        Dim row() As DataRow
        Dim asset_alarm_table As DataSet
        If ReportSelection.nameCB.enabled = True Then
            row = SelectedAssets.Tables("item").Select("asset_UUID='" & assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_UUID").ToString & "' and asset_org_site='" & assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_org_site") & "'")
            If row.Length = 1 Then
                If row(0)(ReportSelection.nameCB.selectedItem.tag) Is DBNull.Value Then
                    atext = ""
                Else
                    atext = row(0)(ReportSelection.nameCB.selectedItem.tag)
                End If
                ' This sets the template's own text, so the chosen prefix carries over to every
                ' later asset clone.
                motoridL.Text = ReportSelection.nameCB.selectedItem.text + ": "
            End If
        End If
        addLabelClone(Me.Sections(1), motoridL)

        addLabelClone(Me.Sections(1), motorid, atext)
        ' The label row sits at the old cursor and the underline at the new one. Starting from 0,
        ' the labels go at 0 and the line at 0.25.
        lastrowpos += 0.25
        addHorizLineClone(Me.Sections(1), assetLine, lastrowpos)
        Dim sampleSet As DataRowCollection
        Dim newds As DataSet

        ' Each row General.getSampleRowset returns for belmemex_as_sect_id serves as one section
        ' key. Each section then gets its events together with their scalar, AABatchData and
        ' numeric rows, gathered per gmt_event.
        sampleSet = General.getSampleRowset(assetds.Tables("q_belmemex_last_test_event"), {"belmemex_as_sect_id"})


        For Each sectionrow As DataRow In sampleSet
            newds = General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event"), "belmemex_as_sect_id = '" & sectionrow("belmemex_as_sect_id") & "'", "NewDataSet")
            For Each nextrow As DataRow In newds.Tables("q_belmemex_last_test_event").Rows

                newds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_scalar_data"), "gmt_event = '" & nextrow("gmt_event") & "'", "NewDataSet"))
                newds.Merge(General.copySelectionToNewDataset(assetds.Tables("AABatchData"), "gmt_event = '" & nextrow("gmt_event") & "'", "NewDataSet"))
                newds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & nextrow("gmt_event") & "'", "NewDataSet"))
            Next
            addSection(newds)
        Next
        ' Set False once any asset has been drawn.
        is_empty = False
        Return True
    End Function

    ''' <summary>
    ''' Copies a template label into the section at the current cursor, with a unique name and
    ''' optional text. In colour mode, a given colour code becomes the background. In no-colour
    ''' mode, the PItestvalue type's severity rank in testDS adds a suffix. Returns False if the
    ''' copy or add throws.
    ''' </summary>
    Public Function addLabelClone(ByRef section As Section, ByRef somelabel As Label, Optional ByVal newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing, Optional ByVal PItestvalue As Integer = 0) As Boolean
        Dim returnvalue As Boolean = True
        Dim pdmastr As String = ""
        Try

            Dim newlabel As Label
            Dim backcolor As Integer
            newlabel = ReportsUtility.copyLabel(somelabel)
            newlabel.Visible = True
            ' Keeps the template's X position and replaces Y with lastrowpos, so all labels cloned
            ' before the cursor moves share one row.
            newlabel.Location = New PointF(newlabel.Location.X, lastrowpos)
            newlabel.Name = newlabel.Name & "BelmeMex" & stupidindex
            stupidindex += 1
            If newtext IsNot Nothing Then
                newlabel.Text = newtext
            End If
            ' Nothing means no colour, but an empty string still goes through the colour
            ' conversion.
            If Not lc_color_code Is Nothing And ShowColor Then
                backcolor = General.convertRGBStringToInteger(lc_color_code)
                newlabel.BackColor = ColorTranslator.FromWin32(backcolor)
                newlabel.ForeColor = Color.Black
            ElseIf ShowColor = False Then
                Try
                    If testDS.Tables.Count > 0 Then
                        ' Rank 5 adds "(Alert)" and rank 10 adds "(Alarm)", both in the bold
                        ' motorsecL font. Other ranks only append a space. If testDS is not set
                        ' yet, or no row matches so the rank is "", the inner Catch leaves the
                        ' text as it was.
                        Select Case CInt(getseverityrankUsingMloc(testDS.Tables("AABatchData"), PItestvalue))
                            Case 0
                                pdmastr = ""
                            Case 5
                                pdmastr = "(Alert)"
                                newlabel.Font = motorsecL.Font
                            Case 10
                                pdmastr = "(Alarm)"
                                newlabel.Font = motorsecL.Font
                        End Select
                        newlabel.Text = newtext & " " & pdmastr
                    End If
                Catch ex As Exception

                End Try
            End If
            section.Controls.Add(newlabel)

        Catch ex As Exception
            returnvalue = False
        End Try
        Return returnvalue

    End Function

    ''' <summary>
    ''' Copies a template line to the given height, or to lastrowpos when none is given. Each line
    ''' counts as a row, and after 21 rows Detail grows by defaultdetailheight and the cursor gains
    ''' an extra 0.25.
    ''' </summary>
    Public Sub addHorizLineClone(ByRef section As Section, ByRef someline As Line, Optional ByVal yposition As Double = -1)

        Dim newline As Line
        newline = ReportsUtility.copyLine(someline)
        If yposition < 0 Then
            yposition = lastrowpos
        End If
        newline.Y1 = yposition
        newline.Y2 = yposition
        newline.Visible = True
        newline.Name = newline.Name & "BelmeMex" & stupidindex
        stupidindex += 1
        section.Controls.Add(newline)
        linecount += 1
        If linecount >= 21 Then


            Try
                Detail.Height = Detail.Height + defaultdetailheight

                lastrowpos += 0.25
                linecount = 0
            Catch ex As Exception

            End Try

        End If
        ' Same guard as in addAsset: Detail is stretched to at least the cursor position.
        If lastrowpos > Detail.Height Then

            heightdiff = lastrowpos - Detail.Height
            Detail.Height = Detail.Height + heightdiff
        End If

    End Sub

    ''' <summary>
    ''' Rows counted since Detail last grew. addAsset and addHorizLineClone add to it and reset it
    ''' to 0 on each growth step.
    ''' </summary>
    Public linecount As Integer = 0
    ''' <summary>
    ''' True until the first asset is drawn, so only later assets get the 0.25 gap above them.
    ''' </summary>
    Public firedetailspace As Boolean = True
    ''' <summary>
    ''' Value shown on the progress bar, one step per processed asset.
    ''' </summary>
    Public count As Integer = 0
    Public heightdiff As Double = 0
    Public is_empty As Boolean = True
    ''' <summary>
    ''' Late-bound selection form. It drives the status text and progress bar and supplies nameCB.
    ''' </summary>
    Public ReportSelection As Object
    Private changeinheight As Double = 0

    ''' <summary>
    ''' Draws a section's name row and underline, then one row per test event. Returns without
    ''' drawing when its event or scalar table is missing or empty.
    ''' </summary>
    Public Sub addSection(ByRef sectionds As DataSet)
        'Each section represents the most recent event for an assets motor
        If Not (General.isValidDatatable(sectionds, "q_belmemex_last_test_event") And General.isValidDatatable(sectionds, "q_belmemex_last_test_scalar_data")) Then
            Return
        End If


        addLabelClone(Me.Sections(1), motorsecL)

        addLabelClone(Me.Sections(1), motorsec, sectionds.Tables("q_belmemex_last_test_event").Rows(0)("belmemex_as_sect_name"))
        lastrowpos += 0.25

        addHorizLineClone(Me.Sections(1), sectionLine, lastrowpos)
        Dim sampleSet As DataRowCollection

        ' Each row returned for gmt_event is one test event. That event's AABatchData and numeric
        ' rows become testDS.
        sampleSet = General.getSampleRowset(sectionds.Tables("q_belmemex_last_test_scalar_data"), {"gmt_event"})


        For Each row As DataRow In sampleSet
            testDS = General.copySelectionToNewDataset(sectionds.Tables("AABatchData"), "gmt_event = '" & row("gmt_event") & "'", "NewDataSet")
            testDS.Merge(General.copySelectionToNewDataset(sectionds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & row("gmt_event") & "'", "NewDataSet"))
            ' Baseline data is requested again for every event, using the first event row's
            ' section id.
            getbaselineinfo = pdo.getBelmeMexBaselineTestScalarDataDataSet(row("asset_org_site"), row("asset_UUID").ToString, sectionds.Tables("q_belmemex_last_test_event").Rows(0)("belmemex_as_sect_id"), PI_ID)
            addTestWithAA(testDS)

        Next

    End Sub

    ''' <summary>
    ''' Draws one test row: date, test voltage, duration, PI, DA, baseline date and baseline voltage
    ''' all at the same cursor. It then moves the cursor 0.25 and adds an underline. Returns at once
    ''' when AABatchData is missing or empty.
    ''' </summary>
    Public Sub addTestWithAA(ByRef testds As DataSet)
        If Not General.isValidDatatable(testds, "AABatchData") Then
            Return
        End If

        Dim currentvalue As String = ""
        Dim belmemex_health_name As String = ""
        Dim alrm_row() As DataRow = selection.Tables("item").Select("asset_org_site = '" & testds.Tables("AABatchData").Rows(0)("asset_org_site") & "' AND asset_UUID = '" & testds.Tables("AABatchData").Rows(0)("asset_UUID").ToString & "'")
        If alrm_row.Length > 0 Then
            belmemex_health_name = alrm_row(0)("belmemex_health_name")
            currentvalue = alrm_row(0)("lc_color_code")
        End If
        ' The stored display date is converted to Date and reformatted with ui's format. A value
        ' that cannot be converted throws.
        Dim datestr As String = testds.Tables("AABatchData").Rows(0)("display_gmt_event")
        Dim datedatastr As String = BelmemexTimeZoneInformation.FormatDisplayDateTime(CType(datestr, Date), ui.DateTimeFormat)

        addLabelClone(Me.Sections(1), lasttestdate, datedatastr)
        Dim datavaluestr As String = ""
        datavaluestr = getDataValueUsingMloc(testds.Tables("q_belmemex_last_test_event_num_data"), TEST_VOLT_MLOC)
        addLabelClone(Me.Sections(1), testvoltage, datavaluestr)
        datavaluestr = getDataValueUsingMloc(testds.Tables("q_belmemex_last_test_event_num_data"), TEST_DURATION_MLOC)
        addLabelClone(Me.Sections(1), duration, datavaluestr)

        ' PI and DA pass their type id as PItestvalue, so the severity suffix in no-colour mode
        ' comes from their own AABatchData rows.
        addLabelClone(Me.Sections(1), PI, getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), PI_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PI_MLOC), PI_MLOC)
        addLabelClone(Me.Sections(1), DA, getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), DA_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), DA_MLOC), DA_MLOC)

        ' The baseline date is that of the test voltage value. "None" (no valid table) and "" (no
        ' matching row) are shown as they are, without date conversion.
        datestr = getdisplaygmteventUsingMloc(getbaselineinfo.Tables("q_belmemex_test_event_num_data"), TEST_VOLT_MLOC)
        If Not datestr = "None" AndAlso datestr <> "" Then
            datedatastr = BelmemexTimeZoneInformation.FormatDisplayDateTime(CType(datestr, Date), ui.DateTimeFormat)
            addLabelClone(Me.Sections(1), baselinedate, datedatastr)
        Else
            addLabelClone(Me.Sections(1), baselinedate, datestr)
        End If
        datavaluestr = getDataValueUsingMloc(getbaselineinfo.Tables("q_belmemex_test_event_num_data"), TEST_VOLT_MLOC)
        addLabelClone(Me.Sections(1), baselinevoltage, datavaluestr)
        lastrowpos += 0.25

        addHorizLineClone(Me.Sections(1), testLine, lastrowpos)
    End Sub


    ''' <summary>
    ''' Returns the first row's display_color for the type. It gives "" when no row matches and
    ''' Nothing when the colour is DBNull.
    ''' </summary>
    Public Function getDisplayColorUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim return_val As String = ""
        If General.isValidDatatable(dt) Then
            Dim ar() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If ar.Length Then

                If ar(0)("display_color") Is DBNull.Value Then
                    return_val = Nothing
                Else
                    return_val = ar(0)("display_color")
                End If
            End If
        End If
        Return return_val
    End Function
    ''' <summary>
    ''' For the first row of the type, a data_status other than "0" shows display_label unchanged.
    ''' Status "0" formats it to Precision decimals. Returns "" when nothing matches.
    ''' </summary>
    Public Function getDisplayValueUsingMlocwithoutlabel(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim return_val As String = ""
        Dim value As String = ""
        If General.isValidDatatable(dt) Then
            Dim ar() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If ar.Length Then
                If ar(0)("data_status") <> "0" Then
                    return_val = ar(0)("display_label")
                Else
                    value = CType(ar(0)("display_label"), String)
                    return_val = setToDecimalFormat(value, CType(ar(0)("Precision"), Integer))
                End If
            End If
        End If
        If return_val Is Nothing Then
            return_val = ""
        End If
        Return return_val
    End Function
    ''' <summary>
    ''' Parses the value as Single and formats it with FormatNumber. "1.23456" with 2 decimals gives
    ''' "1.23". Unparseable text comes back unchanged.
    ''' </summary>
    Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String
        Try
            Dim val As Single = Single.Parse(data_value)
            Return FormatNumber(val, decimal_point)
        Catch ex As Exception
            Return data_value
        End Try
    End Function
    ''' <summary>
    ''' Same as getDisplayValueUsingMlocwithoutlabel, except that a status "0" value also gets its
    ''' engineering unit appended after a space.
    ''' </summary>
    Public Function getDisplayValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim return_val As String = ""
        Dim value As String = ""
        If General.isValidDatatable(dt) Then
            Dim ar() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If ar.Length Then
                If ar(0)("data_status") <> "0" Then
                    return_val = ar(0)("display_label")
                Else
                    value = CType(ar(0)("display_label"), String)
                    return_val = setToDecimalFormat(value, CType(ar(0)("Precision"), Integer)) & " " & ar(0)("belmemex_eu_name")
                End If
            End If
        End If
        If return_val Is Nothing Then
            return_val = ""
        End If
        Return return_val
    End Function
    ''' <summary>
    ''' Returns the first matching row's data_value and eu_type_name joined by a space. It gives ""
    ''' when no row matches and "None" when the table is missing or empty.
    ''' </summary>
    Public Function getDataValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim return_val As String = ""
        If General.isValidDatatable(dt) Then
            Dim ar() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If ar.Length Then
                return_val = ar(0)("data_value") & " " & ar(0)("eu_type_name")
            End If
        Else
            return_val = "None"
        End If
        If return_val Is Nothing Then
            return_val = ""
        End If
        Return return_val
    End Function
    ''' <summary>
    ''' Returns the matching row's display date, "" when no row matches, and "None" when the table
    ''' is missing or empty. addTestWithAA relies on both markers.
    ''' </summary>
    Public Function getdisplaygmteventUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim return_val As String = ""
        If General.isValidDatatable(dt) Then
            Dim ar() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If ar.Length Then
                return_val = ar(0)("display_gmt_event")
            End If
        Else
            return_val = "None"
        End If
        If return_val Is Nothing Then
            return_val = ""
        End If
        Return return_val
    End Function

    ''' <summary>
    ''' Like addLabelClone, but without text, colour or renaming. Copies keep the template's name
    ''' and do not advance stupidindex.
    ''' </summary>
    Public Function addJustLabelClone(ByRef section As Section, ByRef somelabel As Label) As Boolean
        Dim returnvalue As Boolean = True

        Try
            Dim newlabel As Label
            newlabel = ReportsUtility.copyLabel(somelabel)
            newlabel.Visible = True
            newlabel.Location = New PointF(newlabel.Location.X, lastrowpos)
            section.Controls.Add(newlabel)
        Catch ex As Exception
            returnvalue = False
        End Try
        Return returnvalue
    End Function

    ''' <summary>
    ''' Returns the first matching row's severity_rank as a string. It gives "" when no row matches
    ''' and "None" when the table is missing or empty, and addLabelClone's CInt throws on both.
    ''' </summary>
    Public Function getseverityrankUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim return_val As String = ""
        If Not (General.isValidDatatable(dt)) Then
            return_val = "None"
        Else
            Dim ar() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If ar.Length Then
                return_val = ar(0)("severity_rank")
            End If
        End If
        If return_val Is Nothing Then
            return_val = ""
        End If
        Return return_val
    End Function

End Class
End Namespace

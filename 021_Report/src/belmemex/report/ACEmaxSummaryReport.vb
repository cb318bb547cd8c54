' Builds a landscape summary report with one row per selected asset, showing readings from its
' latest power test (voltage, current, power factor, efficiency, impedance imbalance), a Delta DB
' value from tests that carry phase-current readings, the test dates and a condition code.
' forminitialize drives the whole run. It loads last-test events through LastTestReportData and
' fetches numeric, scalar and baseline data from pdo in the batches that splitDS makes.
' BuildAADataset turns each asset's data into AABatchData rows, and the result goes to addAsset,
' then addSection, then addTestWithAA, which draws the cells. Each cell is a copy of a template
' label in Detail, shifted down by lastrowpos. lastrowpos rises by 0.3 only after a whole asset is
' drawn, so all tests of one asset share one row.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util
Imports Report.ReportUtilities
Imports GrapeCity.ActiveReports.Drawing

Namespace belmemex.report
Public Class ACEmaxSummaryReport
    Inherits BaseReport
    ''' <summary>
    ''' Asset rows read through its "item" table: sorted by name to order the report, matched by
    ''' asset_org_site and asset_UUID for condition colours, and pruned of assets that draw nothing.
    ''' </summary>
    Public selection As DataSet
    Protected first_record_empty As Boolean = True
    ''' <summary>
    ''' Vertical offset of the row being drawn inside Detail. Every clone helper adds it to its
    ''' template's Y, so it must only change between assets, never while one asset is being drawn.
    ''' </summary>
    Protected lastrowpos As Double = 0
    ''' <summary>
    ''' Counter appended to every clone name after "BelmeMex", so each copy of the same template
    ''' gets its own name; rowHasClone relies on that name prefix to find copies.
    ''' </summary>
    Protected stupidindex As Integer = 0
    ''' <summary>
    ''' Holds Detail's designer height as read by forminitialize, before any trimming or growth.
    ''' </summary>
    Protected defaultdetailheight As Double
    ''' <summary>
    ''' MLOC type ids matched against belmemex_mloc_type_id in AABatchData. The filters compare them
    ''' as quoted text.
    ''' </summary>
    Public Const RTG_MLOC As Integer = 15
    Public Const CTG_MLOC As Integer = 88
    Public Const RES_MLOC As Integer = 29
    Public Const RES_IMB_MLOC As Integer = 4
    Public Const IND_MLOC As Integer = 38
    Public Const IND_IMB_MLOC As Integer = 3
    Public Const VoltLtLFundRMSavg_12_MLOC As Integer = 9
    Public Const VoltLtLFundRMSImbal_13_MLOC As Integer = 82
    Public Const VoltLtNCrest1_19_MLOC As Integer = 78
    Public Const VoltLtNCrest2_23_MLOC As Integer = 147
    Public Const VoltLtNCrest3_27_MLOC As Integer = 148
    Public Const VoltLtNTHD1_20_MLOC As Integer = 80
    Public Const VoltLtNTHD2_24_MLOC As Integer = 151
    Public Const VoltLtNTHD3_28_MLOC As Integer = 152
    Public Const AvgCurrent_MLOC As Integer = 6
    Public Const PercentFullLoadAmp_MLOC As Integer = 2
    Public Const CurrentFundRMSImbal_47_MLOC As Integer = 19
    Public Const PF_PhaseAverage_72_MLOC As Integer = 70
    Public Const ApproxEfficiency_77_MLOC As Integer = 27
    Public Const ImpSelMag_Pos_93_MLOC As Integer = 59
    Public Const Current_Phase_1_MLOC As Integer = 30
    Public Const Current_Phase_2_MLOC As Integer = 129
    Public Const Current_Phase_3_MLOC As Integer = 130
    ''' <summary>
    ''' Test type ids passed to LastTestReportData and to the pdo queries. addTestWithAA does not
    ''' use them: it tells the two kinds of test apart by which MLOC rows are present.
    ''' </summary>
    Public Const Power_ID As Integer = 13
    Public Const Rotor_ID As Integer = 14
    Public pdo
    Public ui
    ''' <summary>
    ''' When True, readings get the background colour from display_color; when False, they get "*"
    ''' or "**" from severity_rank and AddNote shows the legend.
    ''' </summary>
    Public ShowColor As Boolean
    Public printtest As Boolean = False
    Public powertestfire As Boolean = False
    Public rotorevaltestfire As Boolean = False
    ''' <summary>
    ''' AABatchData and numeric rows of the single test being drawn. addSection sets it before each
    ''' addTestWithAA call, and addLabelClone reads it for colour and severity, so a stale value
    ''' would colour cells from the previous test.
    ''' </summary>
    Dim currentTestDS As DataSet
    Dim assetcount As Integer = 0
    Dim selectionDScount As Integer = 0
    Dim detailheightcount As Double = 1
    Dim pagestatus As Double = 0
    ''' <summary>
    ''' Rows per batch handed to pdo, read from the active selection at the start of forminitialize;
    ''' splitDS divides by it.
    ''' </summary>
    Dim pdoSplitSize As Integer
    Dim splitSelection() As DataSet
    Dim willfireDetailHeight As Boolean = True

    Public seldatesRB As Boolean
    Public alldatesRB As Boolean
    Public fromDTP As DateTime
    Public toDTP As DateTime
    Public ds As DataSet
    Public assetcount2 As Integer = 0
    Public count As Integer = 0
    Public heightdiff As Double = 0
    Public ReportSelection
    Public asset_list As DataSet = Nothing
    ''' <summary>
    ''' Starts True and turns False as soon as any test draws a power or current row; forminitialize
    ''' only adds the legend note once this is False.
    ''' </summary>
    Public is_empty As Boolean = True

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private summaryL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private submitterL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private submitter As GrapeCity.ActiveReports.SectionReportModel.Label
    Private descL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private desc As GrapeCity.ActiveReports.SectionReportModel.Label
    Private rptdateL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private rptdate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private assetnameH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private powerdateH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentdateH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line5 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private voltageH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltageavgH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltageimbalH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltagecfH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltagethdH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentavgH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Label As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentflaL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentimbalH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private pfH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private effH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private impedimbalH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentdeltadbL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private conditioncodeL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line3 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private assetname As GrapeCity.ActiveReports.SectionReportModel.Label
    Private powerdate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentdate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltageavg As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltageimbal As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltagecf As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltagethd As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentavg As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentFLA As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentimbal As GrapeCity.ActiveReports.SectionReportModel.Label
    Private pf As GrapeCity.ActiveReports.SectionReportModel.Label
    Private eff As GrapeCity.ActiveReports.SectionReportModel.Label
    Private impedimbal As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentdeltadb As GrapeCity.ActiveReports.SectionReportModel.Label
    Private conditioncode As GrapeCity.ActiveReports.SectionReportModel.Label
    Private noteL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Sub New()
        MyBase.New()
        '
        ' Required for ActiveReports Designer support
        '
        InitializeComponent()
        ' Runs after InitializeComponent because it works on the section controls, which exist
        ' only once that call has built them.
        ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
    End Sub

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ACEmaxSummaryReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.summaryL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.submitterL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.submitter = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.descL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.desc = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.rptdateL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.rptdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.assetnameH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.powerdateH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentdateH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line5 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.voltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltageavgH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltageimbalH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltagecfH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltagethdH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentavgH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentflaL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentimbalH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.pfH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.effH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.impedimbalH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentdeltadbL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.conditioncodeL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.assetname = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.powerdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltageavg = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltageimbal = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltagecf = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltagethd = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentavg = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentFLA = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentimbal = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.pf = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.eff = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.impedimbal = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentdeltadb = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.conditioncode = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.noteL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submitterL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.descL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.desc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rptdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.assetnameH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.powerdateH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentdateH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltageH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltageavgH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltageimbalH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltagecfH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltagethdH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentavgH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentflaL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentimbalH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pfH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.effH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.impedimbalH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentdeltadbL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.conditioncodeL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.assetname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.powerdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltageavg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltageimbal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltagecf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.voltagethd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentavg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentFLA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentimbal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.impedimbal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentdeltadb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.conditioncode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.noteL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line3, Me.assetname, Me.powerdate, Me.currentdate, Me.voltageavg, Me.voltageimbal, Me.voltagecf, Me.voltagethd, Me.currentavg, Me.currentFLA, Me.currentimbal, Me.pf, Me.eff, Me.impedimbal, Me.currentdeltadb, Me.conditioncode, Me.noteL})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line1, Me.summaryL, Me.submitterL, Me.submitter, Me.descL, Me.desc, Me.rptdateL, Me.rptdate, Me.Line2, Me.assetnameH, Me.powerdateH, Me.currentdateH, Me.Line5, Me.voltageH, Me.voltageavgH, Me.voltageimbalH, Me.voltagecfH, Me.voltagethdH, Me.currentavgH, Me.Label, Me.currentflaL, Me.currentimbalH, Me.pfH, Me.effH, Me.impedimbalH, Me.currentdeltadbL, Me.conditioncodeL})
        Me.PageHeader.Height = 1.84375!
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
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 6.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.03800001!
        Me.Line1.Width = 10.2!
        Me.Line1.X1 = 0.0!
        Me.Line1.X2 = 10.2!
        Me.Line1.Y1 = 0.03800001!
        Me.Line1.Y2 = 0.03800001!
        '
        'summaryL
        '
        Me.summaryL.Height = 0.375!
        Me.summaryL.HyperLink = Nothing
        Me.summaryL.Left = 0.0!
        Me.summaryL.Name = "summaryL"
        Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
        Me.summaryL.Text = "AC EMAX Summary  Report"
        Me.summaryL.Top = 0.0625!
        Me.summaryL.Width = 7.062007!
        '
        'submitterL
        '
        Me.submitterL.Height = 0.2268701!
        Me.submitterL.HyperLink = Nothing
        Me.submitterL.Left = 0.0246063!
        Me.submitterL.Name = "submitterL"
        Me.submitterL.Style = ""
        Me.submitterL.Text = "Submitted By:"
        Me.submitterL.Top = 0.4374999!
        Me.submitterL.Width = 3.469488!
        '
        'submitter
        '
        Me.submitter.Height = 0.2493196!
        Me.submitter.HyperLink = Nothing
        Me.submitter.Left = 0.0246063!
        Me.submitter.Name = "submitter"
        Me.submitter.Style = "white-space: nowrap"
        Me.submitter.Text = ""
        Me.submitter.Top = 0.6643701!
        Me.submitter.Width = 3.388287!
        '
        'descL
        '
        Me.descL.Height = 0.2268701!
        Me.descL.HyperLink = Nothing
        Me.descL.Left = 3.9375!
        Me.descL.Name = "descL"
        Me.descL.Style = ""
        Me.descL.Text = "Description:"
        Me.descL.Top = 0.4375!
        Me.descL.Width = 2.3125!
        '
        'desc
        '
        Me.desc.Height = 0.2352363!
        Me.desc.HyperLink = Nothing
        Me.desc.Left = 3.939962!
        Me.desc.Name = "desc"
        Me.desc.Style = "white-space: nowrap"
        Me.desc.Text = ""
        Me.desc.Top = 0.6643701!
        Me.desc.Width = 2.5!
        '
        'rptdateL
        '
        Me.rptdateL.Height = 0.2268701!
        Me.rptdateL.HyperLink = Nothing
        Me.rptdateL.Left = 7.455708!
        Me.rptdateL.Name = "rptdateL"
        Me.rptdateL.Style = ""
        Me.rptdateL.Text = "Date:"
        Me.rptdateL.Top = 0.4375!
        Me.rptdateL.Width = 1.919292!
        '
        'rptdate
        '
        Me.rptdate.Height = 0.2165433!
        Me.rptdate.HyperLink = Nothing
        Me.rptdate.Left = 7.455708!
        Me.rptdate.Name = "rptdate"
        Me.rptdate.Style = "white-space: nowrap"
        Me.rptdate.Text = ""
        Me.rptdate.Top = 0.6643701!
        Me.rptdate.Width = 1.9375!
        '
        'Line2
        '
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0.0!
        Me.Line2.LineWeight = 6.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.9520833!
        Me.Line2.Width = 10.2!
        Me.Line2.X1 = 0.0!
        Me.Line2.X2 = 10.2!
        Me.Line2.Y1 = 0.9520833!
        Me.Line2.Y2 = 0.9520833!
        '
        'assetnameH
        '
        Me.assetnameH.Height = 0.8366139!
        Me.assetnameH.HyperLink = Nothing
        Me.assetnameH.Left = 0.0246063!
        Me.assetnameH.Name = "assetnameH"
        Me.assetnameH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; vertical-align: middle"
        Me.assetnameH.Text = "Asset Name"
        Me.assetnameH.Top = 0.9842521!
        Me.assetnameH.Width = 2.0!
        '
        'powerdateH
        '
        Me.powerdateH.Height = 0.8366139!
        Me.powerdateH.HyperLink = Nothing
        Me.powerdateH.Left = 2.024606!
        Me.powerdateH.Name = "powerdateH"
        Me.powerdateH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; fo" &
    "nt-weight: bold; text-align: center; vertical-align: middle"
        Me.powerdateH.Text = "Power Analysis"
        Me.powerdateH.Top = 0.9842521!
        Me.powerdateH.Width = 0.8125!
        '
        'currentdateH
        '
        Me.currentdateH.Height = 0.8366139!
        Me.currentdateH.HyperLink = Nothing
        Me.currentdateH.Left = 2.837106!
        Me.currentdateH.Name = "currentdateH"
        Me.currentdateH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; vertical-align: middle"
        Me.currentdateH.Text = "Current Analysis"
        Me.currentdateH.Top = 0.9842521!
        Me.currentdateH.Width = 0.8125!
        '
        'Line5
        '
        Me.Line5.Height = 0.0!
        Me.Line5.Left = 0.0!
        Me.Line5.LineWeight = 3.0!
        Me.Line5.Name = "Line5"
        Me.Line5.Top = 1.822942!
        Me.Line5.Width = 10.21161!
        Me.Line5.X1 = 0.0!
        Me.Line5.X2 = 10.21161!
        Me.Line5.Y1 = 1.822942!
        Me.Line5.Y2 = 1.822942!
        '
        'voltageH
        '
        Me.voltageH.Height = 0.25!
        Me.voltageH.HyperLink = Nothing
        Me.voltageH.Left = 3.666339!
        Me.voltageH.Name = "voltageH"
        Me.voltageH.Style = "background-color: infobackground; font-family: Microsoft Sans Serif; font-size: 9" &
    ".75pt; font-weight: bold; text-align: center; text-decoration: none"
        Me.voltageH.Text = "Voltage"
        Me.voltageH.Top = 0.9863278!
        Me.voltageH.Width = 1.936024!
        '
        'voltageavgH
        '
        Me.voltageavgH.Height = 0.5866142!
        Me.voltageavgH.HyperLink = Nothing
        Me.voltageavgH.Left = 3.690944!
        Me.voltageavgH.Name = "voltageavgH"
        Me.voltageavgH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; fo" &
    "nt-weight: bold; text-align: center; vertical-align: middle"
        Me.voltageavgH.Text = "Avg."
        Me.voltageavgH.Top = 1.234252!
        Me.voltageavgH.Width = 0.5625!
        '
        'voltageimbalH
        '
        Me.voltageimbalH.Height = 0.5866142!
        Me.voltageimbalH.HyperLink = Nothing
        Me.voltageimbalH.Left = 4.253444!
        Me.voltageimbalH.Name = "voltageimbalH"
        Me.voltageimbalH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; vertical-align: middle"
        Me.voltageimbalH.Text = "Imbal."
        Me.voltageimbalH.Top = 1.234252!
        Me.voltageimbalH.Width = 0.4876971!
        '
        'voltagecfH
        '
        Me.voltagecfH.Height = 0.5866142!
        Me.voltagecfH.HyperLink = Nothing
        Me.voltagecfH.Left = 4.753444!
        Me.voltagecfH.Name = "voltagecfH"
        Me.voltagecfH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; fo" &
    "nt-weight: bold; text-align: center; vertical-align: middle"
        Me.voltagecfH.Text = "CF"
        Me.voltagecfH.Top = 1.234252!
        Me.voltagecfH.Width = 0.4375!
        '
        'voltagethdH
        '
        Me.voltagethdH.Height = 0.5866142!
        Me.voltagethdH.HyperLink = Nothing
        Me.voltagethdH.Left = 5.190944!
        Me.voltagethdH.Name = "voltagethdH"
        Me.voltagethdH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; vertical-align: middle"
        Me.voltagethdH.Text = "THD"
        Me.voltagethdH.Top = 1.234252!
        Me.voltagethdH.Width = 0.4375!
        '
        'currentavgH
        '
        Me.currentavgH.Height = 0.5866142!
        Me.currentavgH.HyperLink = Nothing
        Me.currentavgH.Left = 5.628444!
        Me.currentavgH.Name = "currentavgH"
        Me.currentavgH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; fo" &
    "nt-weight: bold; text-align: center; vertical-align: middle"
        Me.currentavgH.Text = "Avg."
        Me.currentavgH.Top = 1.234252!
        Me.currentavgH.Width = 0.5!
        '
        'Label
        '
        Me.Label.Height = 0.2214567!
        Me.Label.HyperLink = Nothing
        Me.Label.Left = 5.626968!
        Me.Label.Name = "Label"
        Me.Label.Style = "background-color: LemonChiffon; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; text-decoration: none"
        Me.Label.Text = "Current"
        Me.Label.Top = 1.010934!
        Me.Label.Width = 1.591535!
        '
        'currentflaL
        '
        Me.currentflaL.Height = 0.5905511!
        Me.currentflaL.HyperLink = Nothing
        Me.currentflaL.Left = 6.1437!
        Me.currentflaL.Name = "currentflaL"
        Me.currentflaL.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; vertical-align: middle"
        Me.currentflaL.Text = "%FLA"
        Me.currentflaL.Top = 1.230316!
        Me.currentflaL.Width = 0.6889763!
        '
        'currentimbalH
        '
        Me.currentimbalH.Height = 0.5866142!
        Me.currentimbalH.HyperLink = Nothing
        Me.currentimbalH.Left = 6.815945!
        Me.currentimbalH.Name = "currentimbalH"
        Me.currentimbalH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; fo" &
    "nt-weight: bold; vertical-align: middle"
        Me.currentimbalH.Text = "Imbal."
        Me.currentimbalH.Top = 1.234252!
        Me.currentimbalH.Width = 0.4375!
        '
        'pfH
        '
        Me.pfH.Height = 0.8366139!
        Me.pfH.HyperLink = Nothing
        Me.pfH.Left = 7.253444!
        Me.pfH.Name = "pfH"
        Me.pfH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt;" &
    " font-weight: bold; text-align: center; vertical-align: middle"
        Me.pfH.Text = "PF"
        Me.pfH.Top = 0.9842521!
        Me.pfH.Width = 0.4375!
        '
        'effH
        '
        Me.effH.Height = 0.8366139!
        Me.effH.HyperLink = Nothing
        Me.effH.Left = 7.753444!
        Me.effH.Name = "effH"
        Me.effH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; fon" &
    "t-weight: bold; text-align: center; vertical-align: middle"
        Me.effH.Text = "Eff."
        Me.effH.Top = 0.9842521!
        Me.effH.Width = 0.5!
        '
        'impedimbalH
        '
        Me.impedimbalH.Height = 0.8366139!
        Me.impedimbalH.HyperLink = Nothing
        Me.impedimbalH.Left = 8.253445!
        Me.impedimbalH.Name = "impedimbalH"
        Me.impedimbalH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75" &
    "pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.impedimbalH.Text = "Impedance Imbalance"
        Me.impedimbalH.Top = 0.9842521!
        Me.impedimbalH.Width = 0.75!
        '
        'currentdeltadbL
        '
        Me.currentdeltadbL.Height = 0.8366139!
        Me.currentdeltadbL.HyperLink = Nothing
        Me.currentdeltadbL.Left = 8.978848!
        Me.currentdeltadbL.Name = "currentdeltadbL"
        Me.currentdeltadbL.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; f" &
    "ont-weight: bold; text-align: center; vertical-align: middle"
        Me.currentdeltadbL.Text = "Delta DB"
        Me.currentdeltadbL.Top = 0.9863278!
        Me.currentdeltadbL.Width = 0.5!
        '
        'conditioncodeL
        '
        Me.conditioncodeL.Height = 0.8366139!
        Me.conditioncodeL.HyperLink = Nothing
        Me.conditioncodeL.Left = 9.478848!
        Me.conditioncodeL.Name = "conditioncodeL"
        Me.conditioncodeL.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75p" &
    "t; font-weight: bold; text-align: center; vertical-align: middle"
        Me.conditioncodeL.Text = "Condition Code"
        Me.conditioncodeL.Top = 0.9863278!
        Me.conditioncodeL.Width = 0.75!
        '
        'Line3
        '
        Me.Line3.Height = 0.0!
        Me.Line3.Left = 0.0!
        Me.Line3.LineWeight = 3.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 0.001!
        Me.Line3.Visible = False
        Me.Line3.Width = 10.2!
        Me.Line3.X1 = 0.0!
        Me.Line3.X2 = 10.2!
        Me.Line3.Y1 = 0.001!
        Me.Line3.Y2 = 0.001!
        '
        'assetname
        '
        Me.assetname.Height = 0.25!
        Me.assetname.HyperLink = Nothing
        Me.assetname.Left = 0.0246063!
        Me.assetname.Name = "assetname"
        Me.assetname.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.assetname.Text = ""
        Me.assetname.Top = 0.03248!
        Me.assetname.Width = 2.0!
        '
        'powerdate
        '
        Me.powerdate.Height = 0.25!
        Me.powerdate.HyperLink = Nothing
        Me.powerdate.Left = 2.024606!
        Me.powerdate.Name = "powerdate"
        Me.powerdate.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.powerdate.Text = ""
        Me.powerdate.Top = 0.03248!
        Me.powerdate.Width = 0.8125!
        '
        'currentdate
        '
        Me.currentdate.Height = 0.25!
        Me.currentdate.HyperLink = Nothing
        Me.currentdate.Left = 2.837106!
        Me.currentdate.Name = "currentdate"
        Me.currentdate.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.currentdate.Text = ""
        Me.currentdate.Top = 0.03248!
        Me.currentdate.Width = 0.8125!
        '
        'voltageavg
        '
        Me.voltageavg.Height = 0.25!
        Me.voltageavg.HyperLink = Nothing
        Me.voltageavg.Left = 3.649606!
        Me.voltageavg.Name = "voltageavg"
        Me.voltageavg.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.voltageavg.Text = ""
        Me.voltageavg.Top = 0.03248!
        Me.voltageavg.Width = 0.6318898!
        '
        'voltageimbal
        '
        Me.voltageimbal.Height = 0.25!
        Me.voltageimbal.HyperLink = Nothing
        Me.voltageimbal.Left = 4.256889!
        Me.voltageimbal.Name = "voltageimbal"
        Me.voltageimbal.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.voltageimbal.Text = ""
        Me.voltageimbal.Top = 0.03248!
        Me.voltageimbal.Width = 0.5167322!
        '
        'voltagecf
        '
        Me.voltagecf.Height = 0.25!
        Me.voltagecf.HyperLink = Nothing
        Me.voltagecf.Left = 4.785925!
        Me.voltagecf.Name = "voltagecf"
        Me.voltagecf.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.voltagecf.Text = ""
        Me.voltagecf.Top = 0.03248!
        Me.voltagecf.Width = 0.4375!
        '
        'voltagethd
        '
        Me.voltagethd.Height = 0.25!
        Me.voltagethd.HyperLink = Nothing
        Me.voltagethd.Left = 5.223425!
        Me.voltagethd.Name = "voltagethd"
        Me.voltagethd.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.voltagethd.Text = ""
        Me.voltagethd.Top = 0.03248!
        Me.voltagethd.Width = 0.4375!
        '
        'currentavg
        '
        Me.currentavg.Height = 0.25!
        Me.currentavg.HyperLink = Nothing
        Me.currentavg.Left = 5.659449!
        Me.currentavg.Name = "currentavg"
        Me.currentavg.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.currentavg.Text = ""
        Me.currentavg.Top = 0.03248!
        Me.currentavg.Width = 0.492126!
        '
        'currentFLA
        '
        Me.currentFLA.Height = 0.25!
        Me.currentFLA.HyperLink = Nothing
        Me.currentFLA.Left = 6.151576!
        Me.currentFLA.Name = "currentFLA"
        Me.currentFLA.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.currentFLA.Text = ""
        Me.currentFLA.Top = 0.03248!
        Me.currentFLA.Width = 0.6230312!
        '
        'currentimbal
        '
        Me.currentimbal.Height = 0.25!
        Me.currentimbal.HyperLink = Nothing
        Me.currentimbal.Left = 6.823819!
        Me.currentimbal.Name = "currentimbal"
        Me.currentimbal.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.currentimbal.Text = ""
        Me.currentimbal.Top = 0.03248!
        Me.currentimbal.Width = 0.4375!
        '
        'pf
        '
        Me.pf.Height = 0.25!
        Me.pf.HyperLink = Nothing
        Me.pf.Left = 7.253819!
        Me.pf.Name = "pf"
        Me.pf.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.pf.Text = ""
        Me.pf.Top = 0.03248!
        Me.pf.Width = 0.4375!
        '
        'eff
        '
        Me.eff.Height = 0.25!
        Me.eff.HyperLink = Nothing
        Me.eff.Left = 7.723424!
        Me.eff.Name = "eff"
        Me.eff.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.eff.Text = ""
        Me.eff.Top = 0.03248!
        Me.eff.Width = 0.5625!
        '
        'impedimbal
        '
        Me.impedimbal.Height = 0.25!
        Me.impedimbal.HyperLink = Nothing
        Me.impedimbal.Left = 8.292327!
        Me.impedimbal.Name = "impedimbal"
        Me.impedimbal.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.impedimbal.Text = ""
        Me.impedimbal.Top = 0.03248!
        Me.impedimbal.Width = 0.6697826!
        '
        'currentdeltadb
        '
        Me.currentdeltadb.Height = 0.25!
        Me.currentdeltadb.HyperLink = Nothing
        Me.currentdeltadb.Left = 8.962104!
        Me.currentdeltadb.Name = "currentdeltadb"
        Me.currentdeltadb.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.currentdeltadb.Text = ""
        Me.currentdeltadb.Top = 0.03248!
        Me.currentdeltadb.Width = 0.5!
        '
        'conditioncode
        '
        Me.conditioncode.Height = 0.25!
        Me.conditioncode.HyperLink = Nothing
        Me.conditioncode.Left = 9.462104!
        Me.conditioncode.Name = "conditioncode"
        Me.conditioncode.Style = "font-size: 8pt; text-align: center; vertical-align: middle; white-space: nowrap"
        Me.conditioncode.Text = ""
        Me.conditioncode.Top = 0.03248!
        Me.conditioncode.Width = 0.75!
        '
        'noteL
        '
        Me.noteL.Height = 0.25!
        Me.noteL.HyperLink = Nothing
        Me.noteL.Left = 3.9375!
        Me.noteL.Name = "noteL"
        Me.noteL.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 10pt; " &
    "font-weight: normal; text-align: center; vertical-align: middle"
        Me.noteL.Text = "*  = Alert,  **  = Alarm"
        Me.noteL.Top = 5.75!
        Me.noteL.Visible = False
        Me.noteL.Width = 2.0!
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
        'ACEmaxSummaryReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.3!
        Me.PageSettings.Margins.Right = 0.3!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 10.21875!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-s" &
    "ize: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold; f" &
    "ont-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-s" &
    "ize: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submitterL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.descL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.desc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rptdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.assetnameH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.powerdateH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentdateH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltageH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltageavgH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltageimbalH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltagecfH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltagethdH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentavgH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentflaL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentimbalH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pfH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.effH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.impedimbalH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentdeltadbL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.conditioncodeL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.assetname, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.powerdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltageavg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltageimbal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltagecf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.voltagethd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentavg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentFLA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentimbal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.impedimbal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentdeltadb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.conditioncode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.noteL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
#Region " ActiveReport Designer generated code "



#End Region


    ''' <summary>
    ''' Must be assigned before forminitialize, which reads its "item" table and deletes rows from
    ''' it.
    ''' </summary>
    Public Property SelectedAssets() As DataSet
        Get
            Return selection
        End Get
        Set(ByVal Value As DataSet)
            selection = Value
        End Set
    End Property

    ''' <summary>
    ''' Gathers the last power and rotor tests of the selected assets (with their scalar and numeric
    ''' values and the baseline tests), has the Alert Alarm component rate them, and draws one row per
    ''' asset. Assets with nothing to report are dropped from the selection.
    ''' </summary>
    Public Sub forminitialize(ByVal username As String, ByVal desc As String, ByVal thisrptdate As String)
        Dim yearEnd As DataSet = Nothing
        ' The 17 MLOC types requested from both the numeric and the scalar queries. RTG, CTG, RES
        ' and IND types are not in this list, so no data is fetched for them here.
        Dim mloclist As New ArrayList({VoltLtLFundRMSavg_12_MLOC, VoltLtLFundRMSImbal_13_MLOC, VoltLtNCrest1_19_MLOC, VoltLtNCrest2_23_MLOC, VoltLtNCrest3_27_MLOC,
                                       VoltLtNTHD1_20_MLOC, VoltLtNTHD2_24_MLOC, VoltLtNTHD3_28_MLOC, AvgCurrent_MLOC, PercentFullLoadAmp_MLOC, CurrentFundRMSImbal_47_MLOC,
                                       PF_PhaseAverage_72_MLOC, ApproxEfficiency_77_MLOC, ImpSelMag_Pos_93_MLOC, Current_Phase_1_MLOC, Current_Phase_2_MLOC, Current_Phase_3_MLOC})

        ' The status display is switched off again both in the Catch and after the Try, so it
        ' closes whether or not gathering fails.
        ReportSelection.ShowStatus = True
        Try
            ReportSelection.SetStatusText = MultiLang.Translate("Gathering Report Data...")
            If General.isValidDatatable(selection, "item") Then
                ' Read before any trimming, so it holds the designer value of 6.0.
                defaultdetailheight = Detail.Height
                submitter.Text = username
                Me.desc.Text = desc
                rptdate.Text = thisrptdate

                ' Events cover both test types for the selected assets. seldatesRB, fromDTP and
                ' toDTP pass the date choice through to it.
                Dim data As New LastTestReportData(pdo, ui, selection, {Power_ID, Rotor_ID}, seldatesRB, fromDTP, toDTP)
                ds = data.Events

                pdoSplitSize = ui.activeselection.pdoDSCallSize
                ' Only the first table is cut into batches. The other tables in each batch keep
                ' their schema but have no rows.
                splitSelection = splitDS(ds)
                ' When splitDS fails it returns Nothing, and the whole event set goes out as one
                ' batch instead.
                If splitSelection Is Nothing Then splitSelection = New DataSet() {ds.Copy}
                For idx As Integer = 0 To splitSelection.GetUpperBound(0)
                    ' splitDS leaves trailing slots empty; see the example there.
                    If splitSelection(idx) Is Nothing Then Continue For
                    ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), Power_ID, mloclist))
                    ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), Rotor_ID, mloclist))
                    ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), Power_ID, mloclist))
                    ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), Rotor_ID, mloclist))
                    ' Created on the first batch. With no batch at all it is still Nothing at the
                    ' baseline merge below, and the exception goes to the Catch that shows the
                    ' no-results message.
                    If yearEnd Is Nothing Then yearEnd = New DataSet
                    ' The True argument asks for a second set of last tests, kept apart from ds.
                    ' BuildAADataset uses them as baselines.
                    yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), Power_ID, True))
                    yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), Rotor_ID, True))
                Next
                ' Uses yearEnd as its own selection, so its scalar table holds the baseline values
                ' that BuildAADataset looks up by MLOC type and gmt_event.
                yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, Power_ID, mloclist))
                yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, Rotor_ID, mloclist))

                ReportSelection.SetStatusText = MultiLang.Translate("Creating report...")
                ' The maximum is the row count before any assets are deleted, and count rises once
                ' per asset, so the bar reaches its end.
                ReportSelection.SetProgressbarMaxValue = selection.Tables("item").Rows.Count

                If General.isValidDatatable(ds, "q_belmemex_last_test_event") Then
                    selectionDScount = selection.Tables("item").Rows.Count
                    ' Select returns an array, so row.Delete inside this loop does not disturb the
                    ' enumeration; the "name ASC" sort fixes the order of rows on the page.
                    For Each row As DataRow In selection.Tables("item").Select("", "name ASC")
                        ' The asset's AABatchData rows, built from its last-test scalars plus
                        ' baseline values, are passed to AssetData together with the raw events.
                        Dim testds As DataSet = BuildAADataset(ds, yearEnd, row("asset_org_site"), row("asset_UUID").ToString)
                        Dim AssetDS As DataSet = data.AssetData(row, ds, testds)

                        assetcount += 1
                        ' An asset without last-test rows draws nothing and leaves the selection.
                        If Not (General.isValidDatatable(AssetDS, "q_belmemex_last_test_scalar_data") And General.isValidDatatable(AssetDS, "AABatchData")) Then
                            row.Delete()
                        Else
                            ' Draws the asset at the current lastrowpos. Only afterwards do the
                            ' position move 0.3 down and the separator line go in at the new
                            ' offset. For example, the first asset's cells sit at 0.03248 and its
                            ' line at 0.3; the second asset's cells start at 0.33248.
                            addAsset(AssetDS, row)
                            lastrowpos += 0.3
                            addHorizLineClone(Sections(1), Line3, lastrowpos)
                        End If
                        count += 1
                        ReportSelection.SetProgressbarValue = count
                    Next
                Else
                    selection.Tables("item").Rows.Clear()
                End If
                ' Commits the deletions, so asset_list ends up holding only the assets that were
                ' drawn.
                selection.AcceptChanges()
                asset_list = selection
                ' Without colours the readings carry "*" and "**": the note explains them.
                If Not ShowColor And Not is_empty Then AddNote()
            End If
            ' Trims Detail down to the last drawn row, so the rows do not run onto an empty page.
            If Detail.Height > lastrowpos Then Detail.Height = lastrowpos
        Catch ex As Exception
            ' Any failure while gathering or drawing lands here; rows already added to Detail stay
            ' in place.
            ReportSelection.ShowStatus = False
            MsgBox(MultiLang.Translate("No results to display for the EMAX Summary Report!"))
        End Try
        ReportSelection.ShowStatus = False
    End Sub

    ''' <summary>
    ''' Copies the rows of the first table into clones of the dataset, pdoSplitSize rows each. The
    ''' array has loadCount + 1 slots, and unused slots stay Nothing. For example, 250 rows and a
    ''' size of 100 give loadCount 3 and slots 0..3: rows 0-99, 100-199 and 200-249 fill slots 0-2,
    ''' and slot 3 stays empty. With 200 rows, slots 2 and 3 stay empty.
    ''' </summary>
    Private Function splitDS(ByRef preSplitDS As DataSet) As DataSet()
        Dim loadCount As Integer = Math.Floor(preSplitDS.Tables(0).Rows.Count / pdoSplitSize) + 1
        Dim newDSArray(loadCount) As DataSet
        Dim newDSArrayIndex As Integer = 0
        Try
            Dim i As Integer = 0
            For i = 0 To preSplitDS.Tables(0).Rows.Count - 1
                newDSArrayIndex = Math.Floor(i / pdoSplitSize)
                ' A new clone starts at every multiple of the batch size. The clone has schema
                ' only, so the import below is the first row in it.
                If (i Mod (pdoSplitSize)) = 0 Then
                    newDSArray(newDSArrayIndex) = preSplitDS.Clone()
                End If
                newDSArray(newDSArrayIndex).Tables(0).ImportRow(preSplitDS.Tables(0).Rows(i))
            Next
            For i = 0 To loadCount
                If newDSArray(i) IsNot Nothing Then
                    newDSArray(i).AcceptChanges()
                End If
            Next
        Catch ex As Exception
            ' Nothing tells forminitialize to fall back to one unsplit copy.
            Return Nothing
        End Try
        Return newDSArray
    End Function

    ''' <summary>
    ''' Draws the name and condition cells at the current lastrowpos, then sends each section group
    ''' of tests to addSection. All of them use the same offset, so the power and current columns of
    ''' one asset end up in one row.
    ''' </summary>
    Function addAsset(ByRef assetds As DataSet, ByRef selectedAssetRow As DataRow) As Boolean
        Dim testds As DataSet

        Dim newtext As String = ""
        Dim alarmRows() As DataRow
        Dim health As String = ""
        Dim backgroundColor As String = ""

        ' Both q_belmemex_last_test_scalar_data here and AABatchData below must have a row; Rows(0)
        ' throws on an empty table.
        Dim asset_name As String = assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_name")

        ' When the name choice is enabled, the column named by the selected item's tag replaces
        ' the asset name, and the header takes that item's text; a DBNull value gives an empty
        ' cell.
        If ReportSelection.nameCB.enabled = True Then
            If selectedAssetRow(ReportSelection.nameCB.selectedItem.tag) Is DBNull.Value Then
                asset_name = ""
            Else
                asset_name = selectedAssetRow(ReportSelection.nameCB.selectedItem.tag)
            End If
            assetnameH.Text = ReportSelection.nameCB.selectedItem.text
        End If

        'section2
        Me.addLabelCloneWithBackGroundColor(Me.Sections.Item(1), Me.assetname, asset_name)

        Dim assetRow As DataRow = assetds.Tables("AABatchData").Rows(0)
        ' health and backgroundColor stay "" when the selection has no matching row. The condition
        ' cell then shows empty text and gets no colour from an empty code.
        alarmRows = selection.Tables("item").Select("asset_org_site = '" & assetRow("asset_org_site") & "' AND asset_UUID = '" & assetRow("asset_UUID").ToString() & "'")
        If alarmRows.Length > 0 Then
            health = alarmRows(0).Item("belmemex_health_name")
            backgroundColor = alarmRows(0).Item("lc_color_code")
        End If
        Me.addLabelCloneCondition(Me.Sections.Item(1), Me.conditioncode, health, backgroundColor)

        ' Tests are grouped by belmemex_as_sect_id. Each group collects its events plus the scalar,
        ' AABatchData and numeric rows of those events before addSection runs.
        Dim dr As DataRowCollection = General.getSampleRowset(assetds.Tables("q_belmemex_last_test_event"), New String() {"belmemex_as_sect_id"})

        For Each row As DataRow In dr
            ' Each group copies its own events, so scalar, AABatchData and numeric rows of other
            ' sections are not merged into it.
            testds = General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event"), "belmemex_as_sect_id = '" & row("belmemex_as_sect_id") & "'", "NewDataSet")
            For Each drrow As DataRow In testds.Tables("q_belmemex_last_test_event").Rows
                testds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_scalar_data"), "gmt_event = '" & drrow("gmt_event") & "'", "NewDataSet"))
                testds.Merge(General.copySelectionToNewDataset(assetds.Tables("AABatchData"), "gmt_event = '" & drrow("gmt_event") & "'", "NewDataSet"))
                testds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & drrow("gmt_event") & "'", "NewDataSet"))
            Next
            addSection(testds)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Places a copy of the template at its own X and at its Y plus lastrowpos. Colour depends on
    ''' ShowColor and on the shared currentTestDS. TestMLOC picks the AABatchData row whose severity
    ''' gives the mark; with the default 0 no row matches, so the mark step fails inside its own Try
    ''' and the text stays plain.
    ''' </summary>
    Function addLabelClone(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label, Optional ByVal newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing, Optional TestMLOC As Integer = 0) As Boolean
        Dim xPos As Double = 0
        Dim yPos As Double = 0
        Dim ReturnVal As Boolean = True
        Dim colorStatus As String = ""
        xPos = somelabel.Location.X
        yPos = somelabel.Location.Y
        yPos += lastrowpos
        Try
            Dim alabel As GrapeCity.ActiveReports.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
            alabel.Visible = True
            alabel.Location = New PointF(xPos, yPos)
            With alabel
                .Name = .Name & "BelmeMex" & stupidindex
                stupidindex += 1
            End With
            If newtext IsNot Nothing Then
                alabel.Text = newtext 'set the text property for the new label
            End If
            ' With ShowColor on and a colour code given, the code is turned into a Win32 colour
            ' with black text. Conversion errors are swallowed and the label keeps its template
            ' colours.
            If lc_color_code IsNot Nothing And ShowColor Then
                Try
                    If (currentTestDS.Tables.Count > 0) Then
                        Dim RGBInt As Integer = General.convertRGBStringToInteger(lc_color_code)
                        alabel.BackColor = System.Drawing.ColorTranslator.FromWin32(RGBInt)
                        alabel.ForeColor = System.Drawing.Color.Black
                    End If
                Catch
                End Try
            ElseIf ShowColor = False Then
                Try
                    If (currentTestDS.Tables.Count > 0) Then
                        ' severity_rank 0, 5 and 10 give "", "*" and "**"; any other rank leaves
                        ' colorStatus empty, so the text gets only a trailing space. A blank rank
                        ' cannot be read as a string or number, so it falls into the Catch and
                        ' leaves the text unchanged.
                        Select Case CInt(getseverityrankUsingMloc(currentTestDS.Tables("AABatchData"), TestMLOC))
                            Case 0
                                colorStatus = ""
                            Case 5
                                colorStatus = "*"
                            Case 10
                                colorStatus = "**"
                        End Select
                        alabel.Text = newtext + " " + colorStatus
                    End If
                Catch
                End Try
            End If

            ' The label is added only if nothing above threw outside the inner Try blocks;
            ' otherwise the function returns False and no cell appears.
            section.Controls.Add(alabel)
        Catch ex As Exception

            ReturnVal = False
        End Try
        Return ReturnVal
    End Function

    ''' <summary>
    ''' The X position is not used; only Y1 and Y2 move. They are set to the template's Y plus
    ''' yposition. Line3 is hidden in the designer, so only the copies show.
    ''' </summary>
    Sub addHorizLineClone(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef someline As GrapeCity.ActiveReports.SectionReportModel.Line, Optional ByVal yposition As Double = -1)
        Dim newline As GrapeCity.ActiveReports.SectionReportModel.Line = ReportsUtility.copyLine(someline)
        Dim xPos As Double = 0
        Dim yPos As Double = 0
        xPos = someline.Location.X
        yPos = someline.Location.Y
        newline.Y1 = yPos + yposition
        newline.Y2 = yPos + yposition
        newline.Visible = True
        With newline
            .Name = .Name & "BelmeMex" & stupidindex
            stupidindex += 1
        End With
        section.Controls.Add(newline)
    End Sub

    ''' <summary>
    ''' The event and scalar tables must both have rows, otherwise printtest is cleared and nothing
    ''' is drawn. Each distinct gmt_event in the scalar data counts as one test.
    ''' </summary>
    Function addSection(ByRef sectionds As DataSet) As Boolean
        If Not (General.isValidDatatable(sectionds, "q_belmemex_last_test_event") _
            And General.isValidDatatable(sectionds, "q_belmemex_last_test_scalar_data")) Then
            Me.printtest = False
            Return False

        End If

        Dim dr As DataRowCollection = General.getSampleRowset(sectionds.Tables("q_belmemex_last_test_scalar_data"), New String() {"gmt_event"})

        For Each row As DataRow In dr
            ' Assigned before addTestWithAA because the label helpers read currentTestDS during
            ' that call; the AABatchData and numeric rows of this event are all it holds.
            currentTestDS = General.copySelectionToNewDataset(sectionds.Tables("AABatchData"), "gmt_event = '" & row("gmt_event") & "'", "NewDataSet")
            currentTestDS.Merge(General.copySelectionToNewDataset(sectionds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & row("gmt_event") & "'", "NewDataSet"))
            addTestWithAA(currentTestDS)
        Next
        Return True


    End Function

    ''' <summary>
    ''' Returns the mean of three values formatted to two decimals. For example, "1.41", "1.42" and
    ''' "1.43" give 4.26 / 3 = 1.42, shown as "1.42". If any of the three does not parse, it returns
    ''' cf1 unchanged.
    ''' </summary>
    Private Function getAverageLabelValue(cf1 As String, cf2 As String, cf3 As String) As String
        Dim cVoltAvg As String = ""

        If getVoltageAverage(cf1, cf2, cf3, cVoltAvg) = True Then
            ' The formatted text is returned as it is, so an average formatted as "2.20" keeps
            ' its trailing zero.
            Return cVoltAvg.ToString
        Else
            Return cf1
        End If

    End Function

    Private Function getVoltageAverage(cf1 As String, cf2 As String, cf3 As String, ByRef cVoltAvg As String) As Boolean
        Try
            Dim cf1_val As Double = Convert.ToDouble(cf1)
            Dim cf2_val As Double = Convert.ToDouble(cf2)
            Dim cf3_val As Double = Convert.ToDouble(cf3)
            cVoltAvg = (cf1_val + cf2_val + cf3_val) / 3
            cVoltAvg = setToDecimalFormat(cVoltAvg, 2)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Draws one test's cells. A row for MLOC type 9 marks a power test. Without it, a phase-1
    ''' current row marks a current test and fills only Delta DB and its date. A test with neither
    ''' draws nothing and leaves is_empty unchanged.
    ''' </summary>
    Sub addTestWithAA(ByRef testds As DataSet)
        If Not General.isValidDatatable(testds, "AABatchData") Then
            Return
        End If

        Dim Current_Phase_1_Value As String = ""
        Dim Current_Phase_2_Value As String = ""
        Dim Current_Phase_3_Value As String = ""

        Dim dtStr As String

        Dim voltageavg_rows() As DataRow = testds.Tables("AABatchData").Select("belmemex_mloc_type_id = '" & VoltLtLFundRMSavg_12_MLOC & "'")
        Dim delta_db_rows() As DataRow = testds.Tables("AABatchData").Select("belmemex_mloc_type_id = '" & Current_Phase_1_MLOC & "'")

        Dim dateFormat As String = ""

        Try
            ' Only the first AABatchData row's gmt_event is used for the date, shown with the
            ' short date pattern "d" of the current culture.
            Dim gmtevent As DateTime = testds.Tables("AABatchData").Rows(0)("gmt_event")
            dtStr = gmtevent.ToString("d")

            If voltageavg_rows.Length <> 0 Then ' Power/Voltage MLOCs
                Me.addLabelClone(Me.Sections.Item(1), Me.voltageavg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSavg_12_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSavg_12_MLOC), VoltLtLFundRMSavg_12_MLOC) ' Voltage Avg
                Me.addLabelClone(Me.Sections.Item(1), Me.voltageimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSImbal_13_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSImbal_13_MLOC), VoltLtLFundRMSImbal_13_MLOC) ' Voltage Imbalance
                Me.addLabelClone(Me.Sections.Item(1), Me.currentavg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), AvgCurrent_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), AvgCurrent_MLOC), AvgCurrent_MLOC) ' Current Amps

                Dim vc1 As String = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest1_19_MLOC)
                Dim vc2 As String = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest2_23_MLOC)
                Dim vc3 As String = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest3_27_MLOC)
                Dim CrestVoltAvgStr As String = getAverageLabelValue(vc1, vc2, vc3)
                ' Crest factor and THD are each averaged over three phase values that always use
                ' two decimals. They pass no MLOC, so they get neither colour nor severity marks.
                Me.addLabelClone(Me.Sections.Item(1), Me.voltagecf, CrestVoltAvgStr) ' Voltage Crest Factor

                Dim vc4 As String = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD1_20_MLOC)
                Dim vc5 As String = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD2_24_MLOC)
                Dim vc6 As String = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD3_28_MLOC)
                Dim VoltTHD1AvgStr As String = getAverageLabelValue(vc4, vc5, vc6)
                Me.addLabelClone(Me.Sections.Item(1), Me.voltagethd, VoltTHD1AvgStr) ' Voltage Total Harmonic Distortion
                Me.addLabelClone(Me.Sections.Item(1), Me.currentFLA, getDisplayValueUsingMloc(testds.Tables("AABatchData"), PercentFullLoadAmp_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PercentFullLoadAmp_MLOC), PercentFullLoadAmp_MLOC) ' Current %FLA
                Me.addLabelClone(Me.Sections.Item(1), Me.currentimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), CurrentFundRMSImbal_47_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), CurrentFundRMSImbal_47_MLOC), CurrentFundRMSImbal_47_MLOC) ' Current Imbalance (Fund)
                Me.addLabelClone(Me.Sections.Item(1), Me.pf, getDisplayValueUsingMloc(testds.Tables("AABatchData"), PF_PhaseAverage_72_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PF_PhaseAverage_72_MLOC), PF_PhaseAverage_72_MLOC) ' PF Phase Average
                Me.addLabelClone(Me.Sections.Item(1), Me.eff, getDisplayValueUsingMloc(testds.Tables("AABatchData"), ApproxEfficiency_77_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), ApproxEfficiency_77_MLOC), ApproxEfficiency_77_MLOC) ' Approx Efficiency
                Me.addLabelClone(Me.Sections.Item(1), Me.impedimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), ImpSelMag_Pos_93_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), ImpSelMag_Pos_93_MLOC), ImpSelMag_Pos_93_MLOC) ' Impedance Imbalance
                Me.addLabelClone(Me.Sections.Item(1), Me.powerdate, dtStr)
                ' dateFormat is always "" here, so a power test leaves a blank grey cell in the
                ' current-date column when no current-date cell is already in that row.
                If Not rowHasClone(Me.Sections.Item(1), Me.currentdate) Then
                    Me.addLabelCloneWithBackGroundColor(Me.Sections.Item(1), Me.currentdate, dateFormat)
                End If
                is_empty = False
            ElseIf delta_db_rows.Length <> 0 Then
                Current_Phase_1_Value = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_1_MLOC)
                Current_Phase_2_Value = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_2_MLOC)
                Current_Phase_3_Value = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_3_MLOC)

                ' Delta DB is the plain mean of the three phase values after two-decimal
                ' formatting. For example, 1.2, 1.5 and 1.8 give 4.5 / 3 = 1.5, shown as "1.50". A
                ' blank or non-numeric phase value shows the phase-1 text instead, as for the
                ' crest factor and THD averages.
                Me.addLabelClone(Me.Sections.Item(1), Me.currentdeltadb, getAverageLabelValue(Current_Phase_1_Value, Current_Phase_2_Value, Current_Phase_3_Value), Nothing, Nothing)

                Me.addLabelCloneWithBackGroundColor(Me.Sections.Item(1), Me.currentdate, dtStr)
                is_empty = False
            End If


        Catch ex As Exception
            ' Labels drawn before the failure stay in the row; the remaining cells for this test
            ' are skipped.
            MsgBox(MultiLang.Translate("Add Test Data Failed"))
        End Try

    End Sub
    ''' <summary>
    ''' Finds a copy of the template on the current row by name prefix and by exact Top. Both sides
    ''' go through the same Single conversion of Y plus lastrowpos, so the exact comparison matches
    ''' copies placed for this row.
    ''' </summary>
    Private Function rowHasClone(ByVal section As GrapeCity.ActiveReports.SectionReportModel.Section, ByVal somelabel As GrapeCity.ActiveReports.SectionReportModel.Label) As Boolean
        Dim yPos As Single = CSng(somelabel.Location.Y + lastrowpos)
        For Each ctl As GrapeCity.ActiveReports.SectionReportModel.ARControl In section.Controls
            If ctl.Name.StartsWith(somelabel.Name & "BelmeMex") AndAlso ctl.Top = yPos Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Makes one AABatchData row per scalar reading of each of the asset's last tests, copying
    ''' value, status, names, units and precision. The baseline test is the yearEnd event with the
    ''' same asset, belmemex_as_sect_id and test_type_id. Any exception returns Nothing.
    ''' </summary>
    Private Function BuildAADataset(ds As DataSet, dsBaseLineTests As DataSet, asset_org_site As String, asset_UUID As String) As DataSet
        Try
            Dim dsAA As DataSet = BelmemexDataset.GetAlarmDataset
            Dim drCell As DataRow
            Dim drCurrentTest As DataRow
            Dim drBaseLineTest() As DataRow
            Dim drBaseScalar() As DataRow
            Dim drTestScalars() As DataRow = ds.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "'")
            For Each drCurrentTest In drTestScalars
                drBaseScalar = ds.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and gmt_event = '" & drCurrentTest("gmt_event") & "'")
                drBaseLineTest = dsBaseLineTests.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_as_sect_id = '" & drCurrentTest("belmemex_as_sect_id") & "' and test_type_id = '" & drCurrentTest("test_type_id") & "'")

                For Each drCellData As DataRow In drBaseScalar
                    drCell = dsAA.Tables("AABatchData").NewRow()
                    drCell("asset_org_site") = drCellData("asset_org_site")
                    drCell("asset_UUID") = drCellData("asset_UUID").ToString
                    drCell("belmemex_mloc_id") = drCellData("belmemex_mloc_id") 'for now this is a test all other columns have the same information - optimally, belmemex_mloc_id should be "selected" from supported_mloc.
                    drCell("belmemex_mloc_type_id") = drCellData("belmemex_mloc_type_id")
                    drCell("data_value") = drCellData("data_value")
                    drCell("data_status") = drCellData("lc_status")
                    ' Left empty here, so getseverityrankUsingMloc can only give a mark once
                    ' something else has filled the rank.
                    drCell("severity_rank") = DBNull.Value
                    drCell("Display_label") = drCellData("data_value")
                    drCell("belmemex_ml_name") = drCellData("belmemex_ml_name") 'colName
                    drCell("belmemex_eu_name") = drCellData("belmemex_eu_name") 'colEU
                    drCell("Precision") = drCellData("decimal_point")
                    drCell("belmemex_as_sect_id") = drCurrentTest("belmemex_as_sect_id")
                    If drBaseLineTest.Length > 0 Then
                        ' When the baseline event is the current test itself, no baseline values
                        ' are copied, so a test is never compared with itself.
                        If drBaseLineTest(0)("gmt_event") <> drCellData("gmt_event") Then
                            Dim drBaseline = dsBaseLineTests.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_mloc_type_id = '" & drCellData("belmemex_mloc_type_id") & "' and gmt_event = '" & drBaseLineTest(0)("gmt_event") & "'")
                            ' If the baseline test has no row for this MLOC type, the baseline
                            ' columns stay empty.
                            If drBaseline.Length > 0 Then
                            drCell("baseline_value") = drBaseline(0)("data_value")
                            drCell("baseline_status") = drBaseline(0)("lc_status")
                            drCell("baseline_display_label") = drBaseline(0)("data_value")
                            End If
                        End If
                    End If
                    drCell("gmt_event") = drCellData("gmt_event") 'gmt_event
                    drCell("display_gmt_event") = drCurrentTest("display_gmt_event")
                    dsAA.Tables("AABatchData").Rows.Add(drCell)
                Next
            Next
            Return dsAA
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the first row of the given MLOC type. A data_status other than "0" shows display_label
    ''' as it is, while "0" formats it with the row's Precision; for example, "12.3456" with
    ''' Precision 2 gives "12.35". No match gives "".
    ''' </summary>
    Function getDisplayValueUsingMloc(ByRef dt As DataTable, belmemex_mloc_type_id As Integer) As String
        Dim dl As String = ""
        If General.isValidDatatable(dt) Then

            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                If rows(0)("data_status") <> "0" Then
                    dl = rows(0)("display_label")
                Else
                    dl = setToDecimalFormat(rows(0)("display_label"), rows(0)("Precision"))
                End If

            End If
        End If
        If dl Is Nothing Then
            dl = ""
        End If
        Return dl
    End Function

    ''' <summary>
    ''' FormatNumber rounds to the given decimals with the current culture's separators, going
    ''' through Single precision first. Text that Single.Parse rejects, such as "", comes back
    ''' unchanged.
    ''' </summary>
    Private Function setToDecimalFormat(data_value As String, decimal_point As Integer) As String
        Try
            Dim val As Single = Single.Parse(data_value)
            Return FormatNumber(val, decimal_point)
        Catch ex As Exception
            Return data_value
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when there is no matching row and Nothing when display_color is DBNull.
    ''' addLabelClone applies a colour only for a non-Nothing value.
    ''' </summary>
    Function getDisplayColorUsingMloc(ByRef dt As DataTable, belmemex_mloc_type_id As Integer) As String
        Dim status As String = ""
        If General.isValidDatatable(dt) Then

            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                If rows(0)("display_color") Is DBNull.Value Then
                    status = Nothing
                Else
                    status = rows(0)("display_color")
                End If
            End If
        End If
        Return status
    End Function

    ''' <summary>
    ''' Same as getDisplayValueUsingMloc except that status "0" always formats to two decimals,
    ''' which is the form getAverageLabelValue averages.
    ''' </summary>
    Function getDisplayValueUsingMlocwithoutlabel(ByRef dt As DataTable, belmemex_mloc_type_id As Integer) As String
        Dim dl As String = ""
        If General.isValidDatatable(dt) Then

            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                If rows(0)("data_status") <> "0" Then
                    dl = rows(0)("display_label")
                Else
                    dl = setToDecimalFormat(rows(0)("display_label"), 2)
                End If
            End If
        End If
        If dl Is Nothing Then
            dl = ""
        End If
        Return dl
    End Function

    ''' <summary>
    ''' Returns the translated "None" when the table has no rows, and "" when no row matches. A
    ''' DBNull rank is not handled here; the caller's Try absorbs that failure.
    ''' </summary>
    Function getseverityrankUsingMloc(ByRef dt As DataTable, belmemex_mloc_type_id As Integer) As String
        Dim as_rank As String = ""
        If General.isValidDatatable(dt) Then
            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                as_rank = rows(0)("severity_rank")
            End If

        Else
            as_rank = MultiLang.Translate("None")
        End If
        If as_rank Is Nothing Then
            as_rank = ""
        End If
        Return as_rank
    End Function

    ''' <summary>
    ''' Places a copy like addLabelClone but always paints it with the system control colour,
    ''' whatever ShowColor is; it is used for name and date cells.
    ''' </summary>
    Function addLabelCloneWithBackGroundColor(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label, Optional ByVal newtext As String = Nothing) As Boolean
        Dim xPos As Double = 0
        Dim yPos As Double = 0
        Dim ReturnVal As Boolean = True


        xPos = somelabel.Location.X
        yPos = somelabel.Location.Y
        yPos += lastrowpos
        Try
            Dim alabel As GrapeCity.ActiveReports.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
            alabel.Visible = True
            alabel.Location = New PointF(xPos, yPos)
            With alabel
                .Name = .Name & "BelmeMex" & stupidindex
                stupidindex += 1
            End With
            If newtext IsNot Nothing Then
                alabel.Text = newtext 'set the text property for the new label
            End If
            alabel.BackColor = System.Drawing.SystemColors.Control

            section.Controls.Add(alabel)
        Catch ex As Exception
            ReturnVal = False
        End Try
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Moves the designer's noteL itself (not a copy) to X 5 and 1.5 below the last row. For
    ''' example, after 4 assets lastrowpos goes from 1.2 to 2.7; since 2.7 is not above 6.0 - 0.25,
    ''' Detail does not grow by 1.6.
    ''' </summary>
    Private Sub AddNote()

        Dim xPos As Double = 5
        Dim yPos As Double = 0

        lastrowpos += 1.5

        yPos = lastrowpos

        If lastrowpos > Detail.Height - 0.25 Then
            Detail.Height += 1.6
        End If
        noteL.Location = New PointF(xPos, yPos)
        noteL.Visible = True
    End Sub

    ''' <summary>
    ''' Unlike the other clone helpers, it keeps the template's name and uses lastrowpos alone as Y,
    ''' without the template's own Y.
    ''' </summary>
    Function addJustLabelClone(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label) As Boolean
        Dim ReturnVal As Boolean = True
        Try
            Dim alabel As GrapeCity.ActiveReports.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
            alabel.Visible = True
            alabel.Location = New PointF(alabel.Location.X, lastrowpos)
            section.Controls.Add(alabel)
        Catch ex As Exception
            'Probably shouldn't throw an exception just because you could not add a clone internally
            ReturnVal = False
        End Try

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Places the condition cell like addLabelClone but without severity marks or a currentTestDS
    ''' check. If the colour conversion throws, the Catch skips the Add, so that row has no
    ''' condition cell.
    ''' </summary>
    Function addLabelCloneCondition(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label, Optional ByVal newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing) As Boolean
        Dim RGBInt As Integer
        Dim xPos As Double = 0
        Dim yPos As Double = 0
        Dim ReturnVal As Boolean = True
        xPos = somelabel.Location.X - 0
        yPos = somelabel.Location.Y
        yPos = yPos + lastrowpos + 0
        Try
            Dim alabel As GrapeCity.ActiveReports.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
            alabel.Visible = True
            alabel.Location = New PointF(xPos, yPos)
            With alabel
                .Name = .Name & "BelmeMex" & stupidindex
                stupidindex += 1
            End With
            If newtext IsNot Nothing Then
                alabel.Text = newtext 'set the text property for the new label
            End If
            If lc_color_code IsNot Nothing And ShowColor Then
                RGBInt = General.convertRGBStringToInteger(lc_color_code)
                alabel.BackColor = System.Drawing.ColorTranslator.FromWin32(RGBInt)
                alabel.ForeColor = System.Drawing.Color.Black
            End If
            section.Controls.Add(alabel)
        Catch ex As Exception
            'Probably shouldn't throw an exception just because you could not add a clone internally
            ReturnVal = False
        End Try
        Return ReturnVal
    End Function

End Class
End Namespace

' Builds a landscape summary report with one block per selected asset, its sections, and one row
' per test event showing date, voltage, ground resistance and capacitance, imbalance values and
' asset condition. forminitialize gathers the events, scalar data and numeric data through pdo, in
' row batches when splitDS succeeds. For each asset it runs the "Alert Alarm" component over data
' built by BuildAADataset, then calls addAsset, which calls addSection, which calls addTestWithAA.
' These place clones of the hidden Detail template controls at the shared running position
' lastrowpos and grow Detail.Height as they go. pdo, ui, ReportSelection, selection, the radio
' flags and ShowColor must be set before forminitialize is called.
Imports System.Data.OleDb
Imports belmemex.util
Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Text.RegularExpressions
Imports belmemex
Imports belmemex.interop
Namespace belmemex.report

Public Class MCESummaryReport

  Inherits BaseReport
  Protected first_record_empty As Boolean = True
  ''' <summary>
  ''' Running Y offset, in inches, inside Detail where the next cloned control is placed. Each row
  ''' adds 0.25 to it, and at the end of forminitialize Detail is trimmed to it.
  ''' </summary>
  Protected lastrowpos As Double = 0
  Public selection As DataSet
  ''' <summary>
  ''' Counter appended to every clone's Name so that controls added to Detail never share a name.
  ''' addLabelClone and addHorizLineClone increment it.
  ''' </summary>
  Protected stupidindex As Integer = 0
  ''' <summary>
  ''' Holds the designed Detail height (6 inches), captured before any clones are added. It is the
  ''' step by which Detail grows when linecount reaches its threshold.
  ''' </summary>
  Protected defaultdetailheight As Double
  ''' <summary>
  ''' Measurement type ids matched against belmemex_mloc_type_id when picking values out of the test
  ''' tables.
  ''' </summary>
  Public Const RTG_MLOC = 15
  Public Const CTG_MLOC = 88
  Public Const RES_MLOC = 29
  Public Const RES_IMB_MLOC = 4
  Public Const IND_MLOC = 38
  Public Const IND_IMB_MLOC = 3
  Public Const TEST_VOLT_MLOC = 71
  ''' <summary>
  ''' Each data query in forminitialize is repeated once for each of these four ids, and the results
  ''' are merged into one dataset.
  ''' </summary>
  Public Const AC_STANDARD_ID = 5
  Public Const DC_STANDARD_ID = 7
  Public Const Sync_ID = 6
  Public Const ResistorBank_ID = 8

  Public pdo ' BelmemexDataObjects
  Public ui ' BelmemexUi
  Public ShowColor As Boolean
  Private testDS As DataSet
  Private assetcount As Integer = 0
  Private selectionDScount As Integer = 0
  Private detailheightcount As Double = 1
  Private pagestatus As Double = 0
  ''' <summary>
  ''' Largest number of event rows sent to pdo in one call. It is read from ui.activeselection
  ''' before splitDS runs.
  ''' </summary>
  Private pdoSplitSize As Integer
  Private splitSelection() As DataSet
  Private compareds As DataSet = New DataSet

  Public alldatesRB As Boolean
  Public seldatesRB As Boolean
  Public selmotorsRB As Boolean
  Public fromDTP As Date
  Public toDTP As Date
  Public ds As DataSet
  Public linecount As Integer = 0
  ''' <summary>
  ''' True until the first asset is written, so only the later assets get an extra 0.25 gap above
  ''' them.
  ''' </summary>
  Public firedetailspace As Boolean = True
  Public count As Integer = 0
  ''' <summary>
  ''' Becomes False once addAsset has written at least one asset.
  ''' </summary>
  Public is_empty As Boolean = True
  Public heightdiff As Double = 0
  Public ReportSelection
  Private changeinheight As Double = 0

  ''' <summary>
  ''' ReportTranslator runs after InitializeComponent because it works on the section controls that
  ''' InitializeComponent creates.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    InitializeComponent()
    ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
  End Sub

  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MCESummaryReport))
    Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
    Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
    Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
    Me.summaryL = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
    Me.submitterL = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.submitter = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.descL = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.desc = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.rptdateL = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.rptdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
    Me.testdateH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.testvoltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.rtgH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.ctgH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.rriH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.iiiH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.mcH = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
    Me.motoridL = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.motorid = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.assetLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
    Me.motorsecL = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.motorsec = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.sectionLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
    Me.testdate = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.rtg = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.ctg = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.rri = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.iii = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.mc = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.testLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
    Me.testvoltage = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
    Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
    CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.submitterL, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.submitter, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.descL, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.desc, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rptdate, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.testdateH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.testvoltageH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rtgH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ctgH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rriH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.iiiH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.mcH, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.motoridL, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.motorid, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.motorsecL, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.motorsec, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.testdate, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rtg, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ctg, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rri, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.iii, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.mc, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.testvoltage, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
    '
    'Detail
    '
    Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.motoridL, Me.motorid, Me.assetLine, Me.motorsecL, Me.motorsec, Me.sectionLine, Me.testdate, Me.rtg, Me.ctg, Me.rri, Me.iii, Me.mc, Me.testLine, Me.testvoltage})
    Me.Detail.Height = 6.0!
    Me.Detail.Name = "Detail"
    '
    'PageHeader
    '
    Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.summaryL, Me.Line1, Me.submitterL, Me.submitter, Me.descL, Me.desc, Me.rptdateL, Me.rptdate, Me.Line2, Me.testdateH, Me.testvoltageH, Me.rtgH, Me.ctgH, Me.rriH, Me.iiiH, Me.mcH, Me.Line3})
    Me.PageHeader.Height = 1.947222!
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
    Me.summaryL.Text = "MCE Summary Report"
    Me.summaryL.Top = 0.0625!
    Me.summaryL.Width = 8.956695!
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
    'submitterL
    '
    Me.submitterL.Height = 0.2268701!
    Me.submitterL.HyperLink = Nothing
    Me.submitterL.Left = 0.0!
    Me.submitterL.Name = "submitterL"
    Me.submitterL.Style = ""
    Me.submitterL.Text = "Submitted By:"
    Me.submitterL.Top = 0.4429134!
    Me.submitterL.Width = 2.65748!
    '
    'submitter
    '
    Me.submitter.Height = 0.2460631!
    Me.submitter.HyperLink = Nothing
    Me.submitter.Left = 0.0246063!
    Me.submitter.Name = "submitter"
    Me.submitter.Style = "white-space: nowrap"
    Me.submitter.Text = ""
    Me.submitter.Top = 0.6643701!
    Me.submitter.Width = 3.412894!
    '
    'descL
    '
    Me.descL.Height = 0.2268701!
    Me.descL.HyperLink = Nothing
    Me.descL.Left = 3.666339!
    Me.descL.Name = "descL"
    Me.descL.Style = ""
    Me.descL.Text = "Description:"
    Me.descL.Top = 0.4375!
    Me.descL.Width = 2.165354!
    '
    'desc
    '
    Me.desc.Height = 0.2706694!
    Me.desc.HyperLink = Nothing
    Me.desc.Left = 3.715551!
    Me.desc.Name = "desc"
    Me.desc.Style = "white-space: nowrap"
    Me.desc.Text = ""
    Me.desc.Top = 0.6643701!
    Me.desc.Width = 3.284449!
    '
    'rptdateL
    '
    Me.rptdateL.Height = 0.2268701!
    Me.rptdateL.HyperLink = Nothing
    Me.rptdateL.Left = 7.3125!
    Me.rptdateL.Name = "rptdateL"
    Me.rptdateL.Style = ""
    Me.rptdateL.Text = "Date:"
    Me.rptdateL.Top = 0.4375!
    Me.rptdateL.Width = 1.521161!
    '
    'rptdate
    '
    Me.rptdate.Height = 0.2460631!
    Me.rptdate.HyperLink = Nothing
    Me.rptdate.Left = 7.381889!
    Me.rptdate.Name = "rptdate"
    Me.rptdate.Style = "white-space: nowrap"
    Me.rptdate.Text = ""
    Me.rptdate.Top = 0.6643701!
    Me.rptdate.Width = 2.30561!
    '
    'Line2
    '
    Me.Line2.Height = 0.0!
    Me.Line2.Left = 0.0!
    Me.Line2.LineWeight = 4.0!
    Me.Line2.Name = "Line2"
    Me.Line2.Top = 0.972277!
    Me.Line2.Width = 9.688!
    Me.Line2.X1 = 0.0!
    Me.Line2.X2 = 9.688!
    Me.Line2.Y1 = 0.972277!
    Me.Line2.Y2 = 0.972277!
    '
    'testdateH
    '
    Me.testdateH.Height = 0.8366139!
    Me.testdateH.HyperLink = Nothing
    Me.testdateH.Left = 0.0!
    Me.testdateH.Name = "testdateH"
    Me.testdateH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.testdateH.Text = "Test Date"
    Me.testdateH.Top = 1.03125!
    Me.testdateH.Width = 1.625!
    '
    'testvoltageH
    '
    Me.testvoltageH.Height = 0.8366139!
    Me.testvoltageH.HyperLink = Nothing
    Me.testvoltageH.Left = 1.625!
    Me.testvoltageH.Name = "testvoltageH"
    Me.testvoltageH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.testvoltageH.Text = "Test Voltage"
    Me.testvoltageH.Top = 1.03125!
    Me.testvoltageH.Width = 0.6875!
    '
    'rtgH
    '
    Me.rtgH.Height = 0.8366139!
    Me.rtgH.HyperLink = Nothing
    Me.rtgH.Left = 2.3125!
    Me.rtgH.Name = "rtgH"
    Me.rtgH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.rtgH.Text = "Resistance to Ground (Alert Alarm)"
    Me.rtgH.Top = 1.03125!
    Me.rtgH.Width = 1.8125!
    '
    'ctgH
    '
    Me.ctgH.Height = 0.8366139!
    Me.ctgH.HyperLink = Nothing
    Me.ctgH.Left = 4.125!
    Me.ctgH.Name = "ctgH"
    Me.ctgH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.ctgH.Text = "Capacitance to Ground (Alert Alarm)"
    Me.ctgH.Top = 1.03125!
    Me.ctgH.Width = 1.5625!
    '
    'rriH
    '
    Me.rriH.Height = 0.8366139!
    Me.rriH.HyperLink = Nothing
    Me.rriH.Left = 5.6875!
    Me.rriH.Name = "rriH"
    Me.rriH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.rriH.Text = "Resistance or Resistive Imbalance (Alert Alarm) %"
    Me.rriH.Top = 1.03125!
    Me.rriH.Width = 1.364583!
    '
    'iiiH
    '
    Me.iiiH.Height = 0.8366139!
    Me.iiiH.HyperLink = Nothing
    Me.iiiH.Left = 7.0625!
    Me.iiiH.Name = "iiiH"
    Me.iiiH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.iiiH.Text = "Inductance or Inductive Imbalance (Alert Alarm) %"
    Me.iiiH.Top = 1.03125!
    Me.iiiH.Width = 1.4375!
    '
    'mcH
    '
    Me.mcH.Height = 0.8366139!
    Me.mcH.HyperLink = Nothing
    Me.mcH.Left = 8.5!
    Me.mcH.Name = "mcH"
    Me.mcH.Style = "font-size: 10pt; font-weight: bold; text-align: center; vertical-align: middle; " &
    "ddo-char-set: 1"
    Me.mcH.Text = "Asset Condition"
    Me.mcH.Top = 1.03125!
    Me.mcH.Width = 1.1875!
    '
    'Line3
    '
    Me.Line3.Height = 0.0!
    Me.Line3.Left = 0.0!
    Me.Line3.LineWeight = 3.0!
    Me.Line3.Name = "Line3"
    Me.Line3.Top = 1.927083!
    Me.Line3.Width = 9.688!
    Me.Line3.X1 = 0.0!
    Me.Line3.X2 = 9.688!
    Me.Line3.Y1 = 1.927083!
    Me.Line3.Y2 = 1.927083!
    '
    'motoridL
    '
    Me.motoridL.Height = 0.25!
    Me.motoridL.HyperLink = Nothing
    Me.motoridL.Left = 0.1476378!
    Me.motoridL.Name = "motoridL"
    Me.motoridL.Style = "font-size: 10.2pt; font-weight: bold; text-align: right; vertical-align: middle"
    Me.motoridL.Text = "Asset:"
    Me.motoridL.Top = 0.02460628!
    Me.motoridL.Visible = False
    Me.motoridL.Width = 2.091535!
    '
    'motorid
    '
    Me.motorid.Height = 0.25!
    Me.motorid.HyperLink = Nothing
    Me.motorid.Left = 2.288386!
    Me.motorid.Name = "motorid"
    Me.motorid.Style = "font-size: 10.2pt; font-weight: normal; vertical-align: middle; white-space: now" &
    "rap"
    Me.motorid.Text = ""
    Me.motorid.Top = 0.03953408!
    Me.motorid.Visible = False
    Me.motorid.Width = 7.406493!
    '
    'assetLine
    '
    Me.assetLine.Height = 0.002296478!
    Me.assetLine.Left = 0.0246063!
    Me.assetLine.LineWeight = 1.0!
    Me.assetLine.Name = "assetLine"
    Me.assetLine.Top = 0.359416!
    Me.assetLine.Visible = False
    Me.assetLine.Width = 9.719483!
    Me.assetLine.X1 = 0.0246063!
    Me.assetLine.X2 = 9.74409!
    Me.assetLine.Y1 = 0.3617125!
    Me.assetLine.Y2 = 0.359416!
    '
    'motorsecL
    '
    Me.motorsecL.Height = 0.25!
    Me.motorsecL.HyperLink = Nothing
    Me.motorsecL.Left = 0.7135826!
    Me.motorsecL.Name = "motorsecL"
    Me.motorsecL.Style = "font-size: 10.2pt; font-weight: bold; text-align: right; vertical-align: middle"
    Me.motorsecL.Text = "Asset Section:"
    Me.motorsecL.Top = 0.3840222!
    Me.motorsecL.Visible = False
    Me.motorsecL.Width = 1.550197!
    '
    'motorsec
    '
    Me.motorsec.Height = 0.25!
    Me.motorsec.HyperLink = Nothing
    Me.motorsec.Left = 2.288386!
    Me.motorsec.Name = "motorsec"
    Me.motorsec.Style = "font-size: 10.2pt; font-weight: normal; vertical-align: middle; white-space: nowr" &
    "ap"
    Me.motorsec.Text = ""
    Me.motorsec.Top = 0.3840222!
    Me.motorsec.Visible = False
    Me.motorsec.Width = 7.406493!
    '
    'sectionLine
    '
    Me.sectionLine.Height = 0.0!
    Me.sectionLine.Left = 0.7746062!
    Me.sectionLine.LineWeight = 1.0!
    Me.sectionLine.Name = "sectionLine"
    Me.sectionLine.Top = 0.6742123!
    Me.sectionLine.Visible = False
    Me.sectionLine.Width = 4.166999!
    Me.sectionLine.X1 = 0.7746062!
    Me.sectionLine.X2 = 4.941606!
    Me.sectionLine.Y1 = 0.6742123!
    Me.sectionLine.Y2 = 0.6742123!
    '
    'testdate
    '
    Me.testdate.Height = 0.25!
    Me.testdate.HyperLink = Nothing
    Me.testdate.Left = 0.0246063!
    Me.testdate.MultiLine = False
    Me.testdate.Name = "testdate"
    Me.testdate.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middl" &
    "e; white-space: nowrap"
    Me.testdate.Text = ""
    Me.testdate.Top = 0.6742123!
    Me.testdate.Visible = False
    Me.testdate.Width = 1.5625!
    '
    'rtg
    '
    Me.rtg.Height = 0.25!
    Me.rtg.HyperLink = Nothing
    Me.rtg.Left = 2.524606!
    Me.rtg.Name = "rtg"
    Me.rtg.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle;" &
    " white-space: nowrap"
    Me.rtg.Text = ""
    Me.rtg.Top = 0.6742123!
    Me.rtg.Visible = False
    Me.rtg.Width = 1.625!
    '
    'ctg
    '
    Me.ctg.Height = 0.25!
    Me.ctg.HyperLink = Nothing
    Me.ctg.Left = 4.149606!
    Me.ctg.Name = "ctg"
    Me.ctg.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
    Me.ctg.Text = ""
    Me.ctg.Top = 0.6742123!
    Me.ctg.Visible = False
    Me.ctg.Width = 1.5625!
    '
    'rri
    '
    Me.rri.Height = 0.25!
    Me.rri.HyperLink = Nothing
    Me.rri.Left = 5.712106!
    Me.rri.Name = "rri"
    Me.rri.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
    Me.rri.Text = ""
    Me.rri.Top = 0.6742123!
    Me.rri.Visible = False
    Me.rri.Width = 1.375!
    '
    'iii
    '
    Me.iii.Height = 0.25!
    Me.iii.HyperLink = Nothing
    Me.iii.Left = 7.087104!
    Me.iii.Name = "iii"
    Me.iii.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
    Me.iii.Text = ""
    Me.iii.Top = 0.6742123!
    Me.iii.Visible = False
    Me.iii.Width = 1.4375!
    '
    'mc
    '
    Me.mc.Height = 0.25!
    Me.mc.HyperLink = Nothing
    Me.mc.Left = 8.524604!
    Me.mc.Name = "mc"
    Me.mc.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middle" &
    "; white-space: nowrap"
    Me.mc.Text = ""
    Me.mc.Top = 0.6742123!
    Me.mc.Visible = False
    Me.mc.Width = 1.188!
    '
    'testLine
    '
    Me.testLine.Height = 0.0!
    Me.testLine.Left = 0.7121062!
    Me.testLine.LineWeight = 1.0!
    Me.testLine.Name = "testLine"
    Me.testLine.Top = 0.9867125!
    Me.testLine.Visible = False
    Me.testLine.Width = 8.979998!
    Me.testLine.X1 = 0.7121062!
    Me.testLine.X2 = 9.692104!
    Me.testLine.Y1 = 0.9867125!
    Me.testLine.Y2 = 0.9867125!
    '
    'testvoltage
    '
    Me.testvoltage.Height = 0.25!
    Me.testvoltage.HyperLink = Nothing
    Me.testvoltage.Left = 1.587106!
    Me.testvoltage.MultiLine = False
    Me.testvoltage.Name = "testvoltage"
    Me.testvoltage.Style = "font-size: 10.2pt; font-weight: normal; text-align: center; vertical-align: middl" &
    "e; white-space: nowrap"
    Me.testvoltage.Text = ""
    Me.testvoltage.Top = 0.6742123!
    Me.testvoltage.Visible = False
    Me.testvoltage.Width = 0.9375!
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
    'MCESummaryReport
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
    Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" &
            "nt-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
    Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bo" &
            "ld; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
    Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" &
            "nt-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
    CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.submitterL, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.submitter, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.descL, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.desc, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rptdate, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.testdateH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.testvoltageH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rtgH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ctgH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rriH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.iiiH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.mcH, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.motoridL, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.motorid, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.motorsecL, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.motorsec, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.testdate, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rtg, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ctg, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rri, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.iii, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.mc, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.testvoltage, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

  End Sub

  Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
  ''' <summary>
  ''' InitializeComponent adds Detail to Sections second, so the code below reaches it as
  ''' Sections.Item(1).
  ''' </summary>
  Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
  Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing

  Dim summaryL As Label
  Dim Line1 As Line
  Dim submitterL As Label
  Dim submitter As Label
  Dim descL As Label
  Dim desc As Label
  Dim rptdateL As Label
  Dim rptdate As Label
  Dim Line2 As Line
  Dim testdateH As Label
  Dim testvoltageH As Label
  Dim rtgH As Label
  Dim ctgH As Label
  Dim rriH As Label
  Dim iiiH As Label
  Dim mcH As Label
  Dim Line3 As Line
  ''' <summary>
  ''' The Detail controls from here on are templates with Visible = False. Only their clones, made
  ''' by addLabelClone and addHorizLineClone, appear in the output, each keeping its template's X
  ''' position.
  ''' </summary>
  Dim motoridL As Label
  Dim motorid As Label
  Dim assetLine As Line
  Dim motorsecL As Label
  Dim motorsec As Label
  Dim sectionLine As Line
  Dim testdate As Label
  Dim rtg As Label
  Dim ctg As Label
  Dim rri As Label
  Dim iii As Label
  Dim mc As Label
  Dim testLine As Line
  Dim testvoltage As Label
  Dim Label42 As Label
  Dim Label43 As Label
  ''' <summary>
  ''' Reads and writes the same object as the public selection field.
  ''' </summary>
  Public Property SelectedAssets() As DataSet
    Get
      Return Me.selection
    End Get
    Set(ByVal value As DataSet)
      Me.selection = value
    End Set
  End Property
  ''' <summary>
  ''' Fills the header labels, loads and filters the data, then writes every asset. Rows of
  ''' selection.Tables("item") that produce no output are deleted and committed, so on return
  ''' selection holds only the reported assets. Any exception ends the run with a "No results"
  ''' message box.
  ''' </summary>
  Public Sub forminitialize(ByVal username As String, ByVal desc As String, ByVal thisrptdate As String)
    Dim yearEnd As DataSet = Nothing
    Dim yearBegin As DataSet = Nothing

    Dim event_strDT As DateTime
    Dim foundRows() As DataRow
    Dim deleteRows() As DataRow
    Dim timestamp As String = ""
    Dim deletetimestamp As String = ""
    Dim deleteaa As String = ""
    Dim deleteasset As String = ""


    ' The status window is hidden again on every exit: the early Exit Sub, the Catch, and the end
    ' of the method.
    ReportSelection.ShowStatus = True

    Try
      Me.ReportSelection.SetStatusText = MultiLang.Translate("Gathering Report Data...")

      ' When selection has no valid "item" table, no data is read and only the height trim below
      ' runs.
      If (General.isValidDatatable(selection, "item")) Then
        Me.defaultdetailheight = Me.Detail.Height
        Me.submitter.Text = username
        Me.desc.Text = desc

        Me.rptdate.Text = thisrptdate

        ' These three lists are copied into the alert-alarm component once per asset.
        Dim belmemex_exceptionDS As DataSet = pdo.getMlocExceptionList
        Dim belmemex_overrangeDS As DataSet = pdo.getMlocOverRangeList
        Dim belmemex_textDS As DataSet = pdo.getMlocTextList

        ' The first argument is omitted. The lookups for all four ids are merged, and table 0 is
        ' later filtered per asset by belmemex_as_type_id.
        Dim belmemex_lookupDS As DataSet = pdo.getAAMlocsByBelmemexList(, AC_STANDARD_ID)
        belmemex_lookupDS.Merge(pdo.getAAMlocsByBelmemexList(, DC_STANDARD_ID))
        belmemex_lookupDS.Merge(pdo.getAAMlocsByBelmemexList(, Sync_ID))
        belmemex_lookupDS.Merge(pdo.getAAMlocsByBelmemexList(, ResistorBank_ID))
        ' ds starts with the test events of the selection. The numeric and scalar data are merged
        ' into this same dataset below.
        ds = pdo.getlasttestevent(selection, AC_STANDARD_ID)
        ds.Merge(pdo.getlasttestevent(selection, DC_STANDARD_ID))
        ds.Merge(pdo.getlasttestevent(selection, Sync_ID))
        ds.Merge(pdo.getlasttestevent(selection, ResistorBank_ID))

        ' NOTE: this report only shows asset sections current with all other assets
        '       and does not support running the report on different dates for different assets.
        Try
          ' Date filter: an event is kept only when fromDTP < event < the midnight after toDTP.
          ' For example, with fromDTP 1 March 00:00 and toDTP 10 March, an event at 10 March 23:00
          ' is kept, but one at exactly 1 March 00:00 is dropped.
          If seldatesRB Then
            For Each row As DataRow In ds.Tables("q_belmemex_last_test_event").Rows
              timestamp = row("gmt_event")
              deletetimestamp = row("gmt_event")

              ' A gmt_event holding a hyphen followed by seven digits is cut to its first 19
              ' characters before CDate parses it. The uncut text is still used to find the row.
              If Regex.IsMatch(timestamp, "-[0-9]{7}") Then
                timestamp = timestamp.Substring(0, 19)
              End If

              event_strDT = CDate(timestamp)
              If Not (event_strDT > fromDTP And event_strDT < toDTP.AddDays(1)) Then
                ' The row is deleted only when exactly one event has that gmt_event text.
                ' ds.AcceptChanges further down commits the deletions.
                foundRows = ds.Tables("q_belmemex_last_test_event").Select("gmt_event = '" & deletetimestamp & "'")
                If foundRows.Length = 1 Then
                  foundRows(0).Delete()

                  Try
                    For Each row1 As DataRow In selection.Tables("item").Rows
                      deleteRows = selection.Tables("item").Select("asset_org_site = '" & deleteaa & "' AND asset_UUID = '" & deleteasset & "'")
                      If deleteRows.Length = 1 Then
                        deleteRows(0).Delete()
                      End If
                    Next

                    selection.AcceptChanges()

                  Catch

                  End Try
                End If
              End If
            Next
            ' yearBegin holds the alert-alarm settings of the selection. It stays Nothing when
            ' neither date option is set.
            yearBegin = General.GetAASettingsDataSet(pdo, selection, "item")
          ElseIf alldatesRB Then
            yearBegin = General.GetAASettingsDataSet(pdo, selection, "item")
          End If

          ' In single-select mode, an active asset at health level "5" stops the report.
          ' Otherwise, items at levels 5, 0 or 4 are removed from selection. The empty Catch below
          ' swallows any failure in this filtering, and the report continues.
          If selmotorsRB Then
            If ui.activeselection.isSingleSelectMode() Then
              If ui.activeselection.asset.lc_health_level_id = "5" Then
                Windows.Forms.MessageBox.Show(MultiLang.Translate("No PI Test Data"), MultiLang.Translate("PIDA Summary Report"),
      MessageBoxButtons.OK,
      MessageBoxIcon.Exclamation)
                ReportSelection.ShowStatus = False
                Exit Sub
              End If
            Else
              Dim row As DataRow() = selection.Tables("item").Select("lc_health_level_id = '5' OR lc_health_level_id = '0' OR lc_health_level_id = '4'")
              For Each delrow As DataRow In row
                delrow.Delete()
              Next
              'commit the delete
              selection.AcceptChanges()
            End If
          End If
        Catch

        End Try
        ds.AcceptChanges()
        ' These seven measurement types are the only ones requested from the data queries.
        Dim mloclist As New ArrayList({RTG_MLOC, CTG_MLOC, RES_MLOC, RES_IMB_MLOC, IND_MLOC, IND_IMB_MLOC, TEST_VOLT_MLOC})

        pdoSplitSize = ui.activeselection.pdoDSCallSize

        ' splitDS returns Nothing when splitting throws, for example when ds has no event rows.
        ' Then the single-call branch below queries with the whole ds.
        splitSelection = splitDS(ds)

        ' The calls with a third argument of True fill yearEnd, the baseline events.
        ' BuildAADataset compares the current values against them. The scalar data for yearEnd is
        ' then fetched from yearEnd itself.
        If splitSelection Is Nothing Then
          ds.Merge(pdo.getReportTestEventNumData(ds, AC_STANDARD_ID, mloclist))
          ds.Merge(pdo.getReportTestEventNumData(ds, DC_STANDARD_ID, mloclist))
          ds.Merge(pdo.getReportTestEventNumData(ds, Sync_ID, mloclist))
          ds.Merge(pdo.getReportTestEventNumData(ds, ResistorBank_ID, mloclist))

          ds.Merge(pdo.getreporttestscalardata(ds, AC_STANDARD_ID, mloclist))
          ds.Merge(pdo.getreporttestscalardata(ds, DC_STANDARD_ID, mloclist))
          ds.Merge(pdo.getreporttestscalardata(ds, Sync_ID, mloclist))
          ds.Merge(pdo.getreporttestscalardata(ds, ResistorBank_ID, mloclist))
          yearEnd = pdo.getlasttestevent(ds, AC_STANDARD_ID, True)
          yearEnd.Merge(pdo.getlasttestevent(ds, DC_STANDARD_ID, True))
          yearEnd.Merge(pdo.getlasttestevent(ds, Sync_ID, True))
          yearEnd.Merge(pdo.getlasttestevent(ds, ResistorBank_ID, True))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, AC_STANDARD_ID, mloclist))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, DC_STANDARD_ID, mloclist))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, Sync_ID, mloclist))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, ResistorBank_ID, mloclist))
        Else
          ' Same queries as above, once per batch. yearEnd is created from the first batch and
          ' merged for the rest. Its scalar data is fetched once, after the loop, for all batches
          ' together.
          For idx = 0 To splitSelection.GetUpperBound(0)
            ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), AC_STANDARD_ID, mloclist))
            ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), DC_STANDARD_ID, mloclist))
            ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), Sync_ID, mloclist))
            ds.Merge(pdo.getReportTestEventNumData(splitSelection(idx), ResistorBank_ID, mloclist))

            ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), AC_STANDARD_ID, mloclist))
            ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), DC_STANDARD_ID, mloclist))
            ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), Sync_ID, mloclist))
            ds.Merge(pdo.getreporttestscalardata(splitSelection(idx), ResistorBank_ID, mloclist))

            If yearEnd Is Nothing Then
              yearEnd = pdo.getlasttestevent(splitSelection(idx), AC_STANDARD_ID, True)
            Else
              yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), AC_STANDARD_ID, True))
            End If
            yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), DC_STANDARD_ID, True))
            yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), Sync_ID, True))
            yearEnd.Merge(pdo.getlasttestevent(splitSelection(idx), ResistorBank_ID, True))

          Next
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, AC_STANDARD_ID, mloclist))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, DC_STANDARD_ID, mloclist))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, Sync_ID, mloclist))
          yearEnd.Merge(pdo.getreporttestscalardata(yearEnd, ResistorBank_ID, mloclist))
        End If

        Me.ReportSelection.SetStatusText = MultiLang.Translate("Creating report...")
        ' One progress step per item; count advances once per item, whether or not it was written.
        Me.ReportSelection.SetProgressbarMaxValue = selection.Tables("item").Rows.Count

        ' Without an event table nothing can be reported, so all items are cleared from the
        ' selection.
        If General.isValidDatatable(ds, "q_belmemex_last_test_event") Then
          Me.selectionDScount = selection.Tables("item").Rows.Count
          Dim assets As DataSet
          Dim testevents As DataSet
          ' Select returns a fixed array sorted by name, so calling row.Delete inside the loop
          ' does not disturb the iteration.
          For Each row As DataRow In selection.Tables("item").Select("", "name ASC")

            assets = General.GetAAFromDataSet(yearBegin, row("asset_org_site"), row("asset_UUID").ToString,
                                              row("lc_aa_local_as"), row("lc_aa_tmp_id"))
            ' Keeps only the lookup rows whose belmemex_g_aa_id equals this asset's
            ' belmemex_as_type_id.
            testevents = General.copySelectionToNewDataset(belmemex_lookupDS.Tables(0), "belmemex_g_aa_id = '" & row("belmemex_as_type_id") & "'", "NewDataSet")
            ' The component is fetched and given fresh copies of the three lists for each asset.
            Dim aa As Object = ui.getComponentRef("Alert Alarm") ' aa component
            aa.setOverRangeDataSet = belmemex_overrangeDS.Copy
            aa.setExceptionDataSet = belmemex_exceptionDS.Copy
            aa.setTextDataSet = belmemex_textDS.Copy
            ' BuildAADataset leaves severity_rank null and display_color unset. The getters read
            ' both columns later from this table, after calcAABatch has run on it. If
            ' BuildAADataset returns Nothing, the testds.Tables access below throws, and the outer
            ' Catch ends the report.
            Dim testds As DataSet = BuildAADataset(ds, yearEnd, row("asset_org_site"), row("asset_UUID").ToString)
            aa.calcAABatch(testds, assets, testevents)

            ' filter out the appropriate rows for this asset

            Dim AssetDS As DataSet = General.copySelectionToNewDataset(ds.Tables("q_belmemex_last_test_event"), "asset_org_site = '" & row("asset_org_site") & "' AND asset_UUID = '" & row("asset_UUID").ToString & "'", "NewDataSet")
            ' Together with the line above, AssetDS collects this asset's rows from the event,
            ' scalar, alert-alarm and numeric tables. addAsset needs at least the event and scalar
            ' rows.
            AssetDS.Merge(General.copySelectionToNewDataset(ds.Tables("q_belmemex_last_test_scalar_data"), "asset_org_site = '" & row("asset_org_site") & "' AND asset_UUID = '" & row("asset_UUID").ToString & "'", "NewDataSet"))
            AssetDS.Merge(General.copySelectionToNewDataset(testds.Tables("AABatchData"), "asset_org_site = '" & row("asset_org_site") & "' AND asset_UUID = '" & row("asset_UUID").ToString & "'", "NewDataSet"))
            AssetDS.Merge(General.copySelectionToNewDataset(ds.Tables("q_belmemex_last_test_event_num_data"), "asset_org_site = '" & row("asset_org_site") & "' AND asset_UUID = '" & row("asset_UUID").ToString & "'", "NewDataSet"))

            'write asset-level stuff
            assetcount += 1
            ' The item is removed from selection, and the AcceptChanges that follows the loop
            ' commits the removal.
            If addAsset(AssetDS) = False Then
              ' nothing could be reported for this asset
              row.Delete()
            End If

            Me.count = Me.count + 1
            Me.ReportSelection.SetProgressbarValue = Me.count
          Next

        Else
          selection.Tables("item").Rows.Clear()
        End If

        selection.AcceptChanges()

      End If


      ' Shrinks Detail so it ends at the last written row. For example, with the designed 6.0 and
      ' lastrowpos 4.25, changeinheight is 1.75 and Detail becomes 4.25. When lastrowpos is
      ' larger, the row writers have already grown Detail.
      If (Me.Detail.Height > Me.lastrowpos) Then
        Me.changeinheight = Me.Detail.Height - Me.lastrowpos
        Me.Detail.Height = Me.Detail.Height - Me.changeinheight
      End If

    Catch ex As Exception
      ReportSelection.ShowStatus = False
      MsgBox(MultiLang.Translate("No results to display for the MCE Summary Report!"))
    End Try

    ReportSelection.ShowStatus = False
  End Sub

  ''' <summary>
  ''' Splits the rows of table 0 into clones of pdoSplitSize rows each. Clone copies the schema
  ''' only, so the other tables travel empty. Example: 250 rows with size 100 gives an array sized
  ''' 0..3; rows go to slots 0, 1 and 2, and ReDim trims the array to 0..2.
  ''' </summary>
  Private Function splitDS(ByRef preSplitDS As DataSet) As DataSet()
    Dim splitSize As Integer = Math.Floor(preSplitDS.Tables(0).Rows.Count / pdoSplitSize) + 1
    Dim SplitDSs(splitSize) As DataSet
    Dim SplitDSIdx As Integer = 0
    Try
      For x = 0 To preSplitDS.Tables(0).Rows.Count - 1
        SplitDSIdx = Math.Floor(x / pdoSplitSize)
        If ((x Mod pdoSplitSize) = 0) Then
          SplitDSs(SplitDSIdx) = preSplitDS.Clone
        End If
        SplitDSs(SplitDSIdx).Tables(0).ImportRow(preSplitDS.Tables(0).Rows(x))
      Next
      ' With zero rows the array is trimmed to a single Nothing slot. The AcceptChanges below then
      ' throws, so the function returns Nothing.
      ReDim Preserve SplitDSs(SplitDSIdx)
      For idx = 0 To SplitDSIdx
        SplitDSs(idx).AcceptChanges()
      Next
    Catch ex As Exception
      Return Nothing
    End Try

    Return SplitDSs
  End Function

  ''' <summary>
  ''' Builds one AABatchData row per scalar row of each last test event of the asset. Any failure
  ''' returns Nothing for the whole asset.
  ''' </summary>
  Private Function BuildAADataset(ds As DataSet, dsBaseLineTests As DataSet, asset_org_site As String, asset_UUID As String) As DataSet
    Try
      Dim aadataset As DataSet = BelmemexDataset.GetAlarmDataset()
      ' Event and scalar rows are matched by comparing the exact text of gmt_event.
      For Each row As DataRow In ds.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "'")
        Dim scalarrows As DataRow() = ds.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and gmt_event = '" & row("gmt_event") & "'")
        ' The baseline is the yearEnd event for the same asset and section. Only the first match
        ' is used.
        Dim baserow As DataRow() = dsBaseLineTests.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_as_sect_id = '" & row("belmemex_as_sect_id") & "'")
        For Each scalarrow As DataRow In scalarrows
          Dim aanewrow As DataRow = aadataset.Tables("AABatchData").NewRow
          aanewrow("asset_org_site") = scalarrow("asset_org_site")
          aanewrow("asset_UUID") = scalarrow("asset_UUID").ToString
          aanewrow("belmemex_mloc_id") = scalarrow("belmemex_mloc_id")
          aanewrow("belmemex_mloc_type_id") = scalarrow("belmemex_mloc_type_id")
          aanewrow("data_value") = scalarrow("data_value")
          aanewrow("data_status") = scalarrow("lc_status")
          ' Left null here. Display_label starts as the raw data_value.
          aanewrow("severity_rank") = DBNull.Value
          aanewrow("Display_label") = scalarrow("data_value")
          aanewrow("belmemex_ml_name") = scalarrow("belmemex_ml_name")
          aanewrow("belmemex_eu_name") = scalarrow("belmemex_eu_name")
          aanewrow("Precision") = scalarrow("decimal_point")
          aanewrow("belmemex_as_sect_id") = row("belmemex_as_sect_id")
          aanewrow("belmemex_tech_type_id") = scalarrow("belmemex_tech_type_id")
          If baserow.Length > 0 Then
            ' Baseline columns are filled only when the baseline event differs from the current
            ' one. The baseline value is taken from the yearEnd scalar row with the same
            ' measurement type at the baseline's gmt_event. When the two events are the same,
            ' these columns stay unset.
            If baserow(0)("gmt_event") <> scalarrow("gmt_event") Then ' a new baseline
              Dim baseds As DataRow() = dsBaseLineTests.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_mloc_type_id = '" & scalarrow("belmemex_mloc_type_id") & "' and gmt_event = '" & baserow(0)("gmt_event") & "'")
              If baseds.Length > 0 Then
                aanewrow("baseline_value") = baseds(0)("data_value")
                aanewrow("baseline_status") = baseds(0)("lc_status")
                aanewrow("baseline_display_label") = baseds(0)("data_value")
              End If
            End If
          End If
          aanewrow("gmt_event") = scalarrow("gmt_event")
          aanewrow("display_gmt_event") = row("display_gmt_event")
          aadataset.Tables("AABatchData").Rows.Add(aanewrow)

        Next
      Next
      Return aadataset
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Writes the asset header row, then one block per section. It returns False without writing
  ''' anything when the asset has no valid scalar or event table. And, not AndAlso, so both checks
  ''' are always evaluated.
  ''' </summary>
  Public Function addAsset(ByRef assetds As DataSet) As Boolean
    If (General.isValidDatatable(assetds, "q_belmemex_last_test_scalar_data") _
      And General.isValidDatatable(assetds, "q_belmemex_last_test_event")) = False Then

      Return False
    End If


    Dim sName As String

    ' Every asset after the first gets a 0.25 gap, which counts as a line. At 20 lines, Detail
    ' grows by the designed height and the count restarts.
    If (firedetailspace) Then
      firedetailspace = False
    ElseIf Not firedetailspace Then
      'adding in the space if its moving to a new table
      Me.lastrowpos += 0.25
      Me.linecount += 1

      If (linecount >= 20) Then
        Try
          Me.Detail.Height += Me.defaultdetailheight
          Me.lastrowpos += 0.0
          Me.linecount = 0
        Catch ex As Exception
        End Try
      End If
      ' Keeps Detail at least as tall as the running position. For example, with Detail at 6.0 and
      ' lastrowpos at 6.25, Detail becomes 6.25.
      If Me.lastrowpos > Me.Detail.Height Then
        Me.heightdiff = Me.lastrowpos - Me.Detail.Height
        Me.Detail.Height = Me.Detail.Height + Me.heightdiff
      End If


    End If


    ' The default name is asset_name from the first scalar row.
    sName = assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_name")

    ' Get from table item 
    If ReportSelection.nameCB.enabled = True Then
      Dim itemrow() As DataRow = SelectedAssets.Tables("item").Select("asset_UUID='" & assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_UUID").ToString & "' and asset_org_site='" & assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0)("asset_org_site") & "'")
      If itemrow.Length = 1 Then
        If (itemrow(0)(ReportSelection.nameCB.selectedItem.tag) IsNot DBNull.Value) Then
          sName = itemrow(0)(ReportSelection.nameCB.selectedItem.tag)
        Else
          sName = ""
        End If
        Me.motoridL.Text = Me.ReportSelection.nameCB.selectedItem.text + ": "
      End If ' *** if itemrow.length
    End If


    ' The label and the value share the current lastrowpos. The position then moves down 0.25 and
    ' the asset rule is drawn there.
    addLabelClone(Me.Sections.Item(1), Me.motoridL)
    addLabelClone(Me.Sections.Item(1), Me.motorid, sName)
    Me.lastrowpos += 0.25
    addHorizLineClone(Me.Sections.Item(1), Me.assetLine, Me.lastrowpos)

    ' sections can be the same.
    ' We need to group them according to sections
    Dim distinctevents As DataRowCollection = General.getSampleRowset(assetds.Tables("q_belmemex_last_test_event"), {"belmemex_as_sect_id"})
    ' For each row from getSampleRowset, a section dataset is built from the event rows with that
    ' section id. It also gets the scalar, alert-alarm and numeric rows whose gmt_event matches
    ' one of those events.
    For Each sectionrow As DataRow In distinctevents
      Dim sectionds As DataSet = General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event"), "belmemex_as_sect_id = '" & sectionrow("belmemex_as_sect_id") & "'", "NewDataSet")
      For Each eventrow As DataRow In sectionds.Tables("q_belmemex_last_test_event").Rows
        sectionds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_scalar_data"), "gmt_event = '" & eventrow("gmt_event") & "'", "NewDataSet"))
        sectionds.Merge(General.copySelectionToNewDataset(assetds.Tables("AABatchData"), "gmt_event = '" & eventrow("gmt_event") & "'", "NewDataSet"))
        sectionds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & eventrow("gmt_event") & "'", "NewDataSet"))
      Next
      addSection(sectionds)
    Next
    is_empty = False

    Return True

  End Function

  ''' <summary>
  ''' Silently writes nothing when the event or scalar table is missing. Otherwise it writes the
  ''' section name row and a rule, then one test row per gmt_event found in the scalar rows.
  ''' </summary>
  Public Sub addSection(ByRef sectionds As DataSet)

    If (General.isValidDatatable(sectionds, "q_belmemex_last_test_event") And General.isValidDatatable(sectionds, "q_belmemex_last_test_scalar_data")) = False Then
      Return
    End If

    addLabelClone(Me.Sections.Item(1), Me.motorsecL)
    addLabelClone(Me.Sections.Item(1), Me.motorsec, sectionds.Tables("q_belmemex_last_test_event").Rows(0)("belmemex_as_sect_name"))

    Me.lastrowpos += 0.25
    addHorizLineClone(Me.Sections.Item(1), Me.sectionLine, Me.lastrowpos)

    'distinct gmt_event rows
    Dim distinctevents As DataRowCollection = General.getSampleRowset(sectionds.Tables("q_belmemex_last_test_scalar_data"), {"gmt_event"})
    For Each eventrow As DataRow In distinctevents
      ' testDS is a field, not a local, because addLabelClone reads Me.testDS to look up severity
      ' ranks when ShowColor is False. It must therefore be set before addTestWithAA runs.
      Me.testDS = General.copySelectionToNewDataset(sectionds.Tables("AABatchData"), "gmt_event = '" & eventrow("gmt_event") & "'", "NewDataSet")
      testDS.Merge(General.copySelectionToNewDataset(sectionds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & eventrow("gmt_event") & "'", "NewDataSet"))
      addTestWithAA(Me.testDS)
    Next

  End Sub


  ''' <summary>
  ''' Writes one table row. All its cells share the current lastrowpos; then the position moves down
  ''' 0.25 and a rule is drawn. It needs at least one AABatchData row, which supplies the asset keys
  ''' and the event time.
  ''' </summary>
  Sub addTestWithAA(ByRef testds As DataSet)
    If General.isValidDatatable(testds, "AABatchData") = False Then
      Return
    End If

    'pull out the health level ("5" etc ) from selection->item->belmemex_health_name
    Dim healthdescription As String = ""
    Dim lc_color_code As String = ""
    Dim formattedtime As String = ""
    Dim gmt_event As String = ""

    ' The condition text and colour come from the selection item. When no item matches, both stay
    ' empty.
    Dim itemrow() As DataRow = selection.Tables("item").Select("asset_org_site = '" & testds.Tables("AABatchData").Rows(0)("asset_org_site") & "' AND asset_UUID = '" & testds.Tables("AABatchData").Rows(0)("asset_UUID").ToString & "'")
    If itemrow.Length > 0 Then
      healthdescription = itemrow(0)("belmemex_health_name")
      lc_color_code = itemrow(0)("lc_color_code")
    End If
    gmt_event = testds.Tables("AABatchData").Rows(0)("display_gmt_event")

    ' Display datetime in local asset server Time.
    formattedtime = BelmemexTimeZoneInformation.FormatDisplayDateTime(CDate(gmt_event), ui.DateTimeFormat)

    addLabelClone(Me.Sections.Item(1), Me.testdate, formattedtime)

    ' Test voltage is the raw value followed by eu_type_name, from the numeric table. It gets no
    ' colour and a severity lookup for type 0.
    Dim testvolt As String = getDataValueUsingMloc(testds.Tables("q_belmemex_last_test_event_num_data"), Me.TEST_VOLT_MLOC)
    addLabelClone(Me.Sections.Item(1), Me.testvoltage, testvolt)
    ' resistance to ground

    addLabelClone(Me.Sections.Item(1), Me.rtg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), RTG_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), RTG_MLOC), RTG_MLOC)

    ' capacitance to ground
    addLabelClone(Me.Sections.Item(1), Me.ctg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), CTG_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), CTG_MLOC), CTG_MLOC)
    ' resistance imbalance
    testvolt = getDisplayValueUsingMloc(testds.Tables("AABatchData"), Me.RES_IMB_MLOC)
    Dim lc_color As String
    lc_color = getDisplayColorUsingMloc(testds.Tables("AABatchData"), Me.RES_IMB_MLOC)
    Try
      testvolt = Format(Double.Parse(testvolt), "0.#####")
    Catch
    End Try

    ' With no imbalance row the text is empty, so the cell falls back to plain resistance. Its
    ' colour and severity lookup then use RES_MLOC.
    If testvolt.Length = 0 Then
      testvolt = getDisplayValueUsingMloc(testds.Tables("AABatchData"), RES_MLOC)
      lc_color = getDisplayColorUsingMloc(testds.Tables("AABatchData"), RES_MLOC)
      addLabelClone(Me.Sections.Item(1), Me.rri, testvolt, lc_color, RES_MLOC)
    Else

      addLabelClone(Me.Sections.Item(1), Me.rri, testvolt, lc_color, RES_IMB_MLOC)
    End If

    ' inductive imbalance
    testvolt = getDisplayValueUsingMloc(testds.Tables("AABatchData"), Me.IND_IMB_MLOC)
    lc_color = getDisplayColorUsingMloc(testds.Tables("AABatchData"), Me.IND_IMB_MLOC)
    Try
      testvolt = Format(Double.Parse(testvolt), "0.#####")
    Catch
    End Try

    ' Same fallback as resistance: no inductive-imbalance row means the plain inductance value and
    ' colour are shown.
    If testvolt.Length = 0 Then
      testvolt = getDisplayValueUsingMloc(testds.Tables("AABatchData"), Me.IND_MLOC)
      lc_color = getDisplayColorUsingMloc(testds.Tables("AABatchData"), Me.IND_MLOC)
      addLabelClone(Me.Sections.Item(1), Me.iii, testvolt, lc_color, IND_MLOC)
    Else
      addLabelClone(Me.Sections.Item(1), Me.iii, testvolt, lc_color, IND_IMB_MLOC)
    End If

    ' Add health value already retreived from selection->item->belmemex_health_name

    addLabelClone(Me.Sections.Item(1), Me.mc, healthdescription, lc_color_code)
    ' draw test lines across the entire thing

    Me.lastrowpos += 0.25

    addHorizLineClone(Me.Sections.Item(1), Me.testLine, Me.lastrowpos)
  End Sub

  ''' <summary>
  ''' Clones a template label at the template's X and the current lastrowpos, gives it a unique
  ''' name, and optionally new text. It does not move lastrowpos; callers do that. Returns False
  ''' when cloning or adding the clone fails.
  ''' </summary>
  Public Function addLabelClone(ByRef section As Section, ByRef somelabel As Label, Optional ByVal newtext As String = Nothing, Optional lc_color_code As String = Nothing, Optional TestMLOC As Integer = 0) As Boolean
    Dim status As Boolean = True
    Dim selecttext As String = ""
    Try
      Dim copy As GrapeCity.ActiveReports.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
      copy.Visible = True
      copy.Location = New PointF(copy.Location.X, Me.lastrowpos)
      copy.Name = copy.Name & "BelmeMex" & stupidindex

      stupidindex += 1
      If newtext IsNot Nothing Then
        copy.Text = newtext

      End If
      ' Set color code
      If lc_color_code IsNot Nothing And Me.ShowColor = True Then
        Dim rgbvalue As Integer = General.convertRGBStringToInteger(lc_color_code)
        copy.BackColor = ColorTranslator.FromWin32(rgbvalue)
        copy.ForeColor = System.Drawing.Color.Black
      ElseIf Me.ShowColor = False Then
        ' Without colour, severity is shown as text instead: rank 5 appends "(Alert)" and rank 10
        ' appends "(Alarm)", both with the bold motorsecL font. Rank 0 and other ranks append only
        ' a space. An empty or missing rank makes CInt throw; the empty Catch then leaves the text
        ' as already set.
        Try
          If Me.testDS.Tables.Count > 0 Then
            Select Case CInt(getseverityrankUsingMloc(Me.testDS.Tables("AABatchData"), TestMLOC))
              Case 0
                selecttext = ""
              Case 5
                selecttext = MultiLang.Translate("(Alert)")
                copy.Font = Me.motorsecL.Font
              Case 10
                selecttext = MultiLang.Translate("(Alarm)")
                copy.Font = Me.motorsecL.Font
            End Select
            copy.Text = newtext + " " + selecttext
          End If
        Catch

        End Try
      End If

      section.Controls.Add(copy)
    Catch
      status = False
    End Try
    Return status
  End Function

  ''' <summary>
  ''' Draws a copy of a template line at yposition, or at lastrowpos when the argument is negative.
  ''' It shares linecount with addAsset: at 21 lines, Detail grows by the designed height,
  ''' lastrowpos gains an extra 0.25 gap, and the count restarts.
  ''' </summary>
  Public Sub addHorizLineClone(ByRef section As Section, ByRef someline As Line, Optional ByVal yposition As Double = -1)

    Dim newline As GrapeCity.ActiveReports.SectionReportModel.Line
    newline = ReportsUtility.copyLine(someline)
    If (yposition < 0) Then
      yposition = Me.lastrowpos
    End If
    newline.Y1 = yposition
    newline.Y2 = yposition
    newline.Visible = True
    newline.Name = newline.Name & "BelmeMex" & stupidindex
    stupidindex += 1
    section.Controls.Add(newline)

    Me.linecount += 1
    If Me.linecount >= 21 Then
      Try
        Me.Detail.Height += Me.defaultdetailheight
        Me.lastrowpos += 0.25
        Me.linecount = 0
      Catch ex As Exception
      End Try
    End If
    ' For example, with Detail at 6.0 and lastrowpos at 6.5, heightdiff is 0.5 and Detail becomes
    ' 6.5.
    If Me.lastrowpos > Me.Detail.Height Then
      Me.heightdiff = Me.lastrowpos - Me.Detail.Height
      Me.Detail.Height = Me.Detail.Height + Me.heightdiff
    End If
  End Sub
  ''' <summary>
  ''' Uses the first row of the given type. The mask is "#." plus one "0" per decimal place; for
  ''' example, decimal_point 2 gives "#.00", so 3.14159 becomes "3.14". The unit name follows after
  ''' a space. Returns "" when no row matches.
  ''' </summary>
  Public Function getValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
    Dim datavalue As String = ""
    Dim mask As String = "#."
    If General.isValidDatatable(dt) Then
      Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
      If rows.Length = 0 Then
        Return ""
      Else
        Dim value As Double = rows(0)("data_value")

        For x = 0 To (rows(0)("decimal_point") - 1)
          mask += "0"
        Next x

        datavalue = value.ToString(mask) & " " & rows(0)("belmemex_eu_name")
      End If ' if rows.length
    End If ' if valid dataset selection list

    If datavalue Is Nothing Then
      Return ""
    Else
      Return datavalue
    End If
  End Function

  ''' <summary>
  ''' Returns "" for an invalid table or no matching row, and Nothing when display_color is null.
  ''' addLabelClone treats Nothing as "no colour".
  ''' </summary>
  Public Function getDisplayColorUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
    Dim dColor As String = ""

    If General.isValidDatatable(dt) Then
      Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
      If rows.Length = 0 Then
        ' do nothing
      ElseIf rows(0)("display_color") Is DBNull.Value Then
        dColor = Nothing
      Else
        dColor = rows(0)("display_color")
      End If ' test if no rows
    End If ' test for valid dataset

    Return dColor
  End Function

  ''' <summary>
  ''' When data_status is not "0", display_label is shown as is. When it is "0", display_label is
  ''' rounded to Precision and followed by the unit; for example, "12.3456" with Precision 2 becomes
  ''' "12.35 MOhm" for unit MOhm.
  ''' </summary>
  Public Function getDisplayValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
    Dim dValue As String = ""

    If General.isValidDatatable(dt) Then
      Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
      If rows.Length = 0 Then
        ' do nothing
      ElseIf rows(0)("data_status") <> "0" Then
        dValue = rows(0)("display_label")
      Else
        dValue = setToDecimalFormat(rows(0)("display_label"), rows(0)("Precision")) & " " & rows(0)("belmemex_eu_name")
      End If ' test if no rows
    End If ' test for valid dataset

    If dValue Is Nothing Then
      Return ""
    Else
      Return dValue
    End If
  End Function

  ''' <summary>
  ''' Raw data_value followed by eu_type_name, with no rounding. Used for the numeric test-event
  ''' table.
  ''' </summary>
  Public Function getDataValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
    Dim dValue As String = ""

    If General.isValidDatatable(dt) Then
      Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
      If rows.Length <> 0 Then
        dValue = rows(0)("data_value") & " " & rows(0)("eu_type_name")
      End If ' test if no rows
    End If ' test for valid dataset

    If dValue Is Nothing Then
      Return ""
    Else
      Return dValue
    End If
  End Function

  ''' <summary>
  ''' Parses as Single, so only about seven significant digits survive. Text that does not parse is
  ''' returned unchanged.
  ''' </summary>
  Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String
    Try
      Dim d_val As Single = Single.Parse(data_value)
      Return (FormatNumber(d_val, decimal_point))
    Catch ex As Exception
      Return data_value
    End Try
  End Function

  ''' <summary>
  ''' Like addLabelClone, but the clone keeps the template's name and text and gets no colour or
  ''' severity handling.
  ''' </summary>
  Public Function addJustLabelClone(ByRef section As Section, ByRef somelabel As Label) As Boolean
    Dim status As Boolean = True
    Try
      Dim copy As GrapeCity.ActiveReports.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
      copy.Visible = True
      copy.Location = New PointF(copy.Location.X, Me.lastrowpos)
      section.Controls.Add(copy)
    Catch ex As Exception
      status = False
    End Try
    Return status
  End Function
  ''' <summary>
  ''' Returns "" when no row matches and the translated "None" when the table is invalid.
  ''' addLabelClone cannot convert either to a number and keeps the label text unchanged. A null
  ''' severity_rank makes the assignment below throw, which addLabelClone's Catch also absorbs.
  ''' </summary>
  Public Function getseverityrankUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
    Dim rank As String = ""
    If General.isValidDatatable(dt) Then
      Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
      If rows.Length = 0 Then
        ' return nothing, but if the value is nothing and not set to ""
        ' then ??#NAME? shows up.
      Else
        rank = rows(0)("severity_rank")
      End If ' if rows.length
    Else
      rank = MultiLang.Translate("None")

    End If ' if valid dataset selection list
    If rank Is Nothing Then
      Return ""
    Else
      Return rank
    End If
  End Function


End Class

End Namespace

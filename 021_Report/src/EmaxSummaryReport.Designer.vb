Partial Public Class EmaxSummaryReport
    Inherits belmemex.report.BaseReport

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter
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
    Private voltageH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltageavgH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltageimbalH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltagecfH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private voltagethdH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentavgH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentflaL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentimbalH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private pfH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private effH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private impedimbalH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private conditioncodeL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private currentdeltadbL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line3 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Line5 As GrapeCity.ActiveReports.SectionReportModel.Line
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

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmaxSummaryReport))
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
        Me.voltageH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltageavgH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltageimbalH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltagecfH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.voltagethdH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentavgH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentflaL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentimbalH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.pfH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.effH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.impedimbalH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.conditioncodeL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.currentdeltadbL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Line5 = New GrapeCity.ActiveReports.SectionReportModel.Line()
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
        CType(Me.currentflaL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentimbalH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pfH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.effH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.impedimbalH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.conditioncodeL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currentdeltadbL, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.assetnameH, Me.powerdateH, Me.currentdateH, Me.voltageH, Me.voltageavgH, Me.voltageimbalH, Me.voltagecfH, Me.voltagethdH, Me.currentavgH, Me.currentflaL, Me.currentimbalH, Me.pfH, Me.effH, Me.impedimbalH, Me.conditioncodeL, Me.currentdeltadbL, Me.Line3, Me.Line5, Me.assetname, Me.powerdate, Me.currentdate, Me.voltageavg, Me.voltageimbal, Me.voltagecf, Me.voltagethd, Me.currentavg, Me.currentFLA, Me.currentimbal, Me.pf, Me.eff, Me.impedimbal, Me.currentdeltadb, Me.conditioncode, Me.noteL})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line1, Me.summaryL, Me.submitterL, Me.submitter, Me.descL, Me.desc, Me.rptdateL, Me.rptdate, Me.Line2})
        Me.PageHeader.Height = 1.0!
        Me.PageHeader.Name = "PageHeader"
        '
        'PageFooter
        '
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'Line1
        '
        Me.Line1.Height = 0!
        Me.Line1.Left = 0!
        Me.Line1.LineWeight = 6.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.03800001!
        Me.Line1.Width = 10.2!
        Me.Line1.X1 = 0!
        Me.Line1.X2 = 10.2!
        Me.Line1.Y1 = 0.03800001!
        Me.Line1.Y2 = 0.03800001!
        '
        'summaryL
        '
        Me.summaryL.Height = 0.375!
        Me.summaryL.HyperLink = Nothing
        Me.summaryL.Left = 0!
        Me.summaryL.Name = "summaryL"
        Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
        Me.summaryL.Text = "EMAX Summary  Report"
        Me.summaryL.Top = 0.07658333!
        Me.summaryL.Width = 5.339567!
        '
        'submitterL
        '
        Me.submitterL.Height = 0.2268701!
        Me.submitterL.HyperLink = Nothing
        Me.submitterL.Left = 0!
        Me.submitterL.Name = "submitterL"
        Me.submitterL.Style = ""
        Me.submitterL.Text = "Submitted By:"
        Me.submitterL.Top = 0.4375!
        Me.submitterL.Width = 2.65748!
        '
        'submitter
        '
        Me.submitter.Height = 0.2706694!
        Me.submitter.HyperLink = Nothing
        Me.submitter.Left = 0!
        Me.submitter.Name = "submitter"
        Me.submitter.Style = ""
        Me.submitter.Text = ""
        Me.submitter.Top = 0.6643701!
        Me.submitter.Width = 3.78937!
        '
        'descL
        '
        Me.descL.Height = 0.2214567!
        Me.descL.HyperLink = Nothing
        Me.descL.Left = 3.912401!
        Me.descL.Name = "descL"
        Me.descL.Style = ""
        Me.descL.Text = "Description:"
        Me.descL.Top = 0.4429134!
        Me.descL.Width = 2.583662!
        '
        'desc
        '
        Me.desc.Height = 0.2706694!
        Me.desc.HyperLink = Nothing
        Me.desc.Left = 3.961614!
        Me.desc.Name = "desc"
        Me.desc.Style = ""
        Me.desc.Text = ""
        Me.desc.Top = 0.6643701!
        Me.desc.Width = 3.78937!
        '
        'rptdateL
        '
        Me.rptdateL.Height = 0.2253937!
        Me.rptdateL.HyperLink = Nothing
        Me.rptdateL.Left = 7.898625!
        Me.rptdateL.Name = "rptdateL"
        Me.rptdateL.Style = ""
        Me.rptdateL.Text = "Date:"
        Me.rptdateL.Top = 0.4429134!
        Me.rptdateL.Width = 2.165354!
        '
        'rptdate
        '
        Me.rptdate.Height = 0.2706694!
        Me.rptdate.HyperLink = Nothing
        Me.rptdate.Left = 7.898625!
        Me.rptdate.Name = "rptdate"
        Me.rptdate.Style = ""
        Me.rptdate.Text = ""
        Me.rptdate.Top = 0.6643701!
        Me.rptdate.Width = 2.13435!
        '
        'Line2
        '
        Me.Line2.Height = 0!
        Me.Line2.Left = 0!
        Me.Line2.LineWeight = 6.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.9520833!
        Me.Line2.Width = 10.2!
        Me.Line2.X1 = 0!
        Me.Line2.X2 = 10.2!
        Me.Line2.Y1 = 0.9520833!
        Me.Line2.Y2 = 0.9520833!
        '
        'assetnameH
        '
        Me.assetnameH.Height = 0.8791834!
        Me.assetnameH.HyperLink = Nothing
        Me.assetnameH.Left = 0!
        Me.assetnameH.Name = "assetnameH"
        Me.assetnameH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.assetnameH.Text = "Asset Name"
        Me.assetnameH.Top = 0.03125!
        Me.assetnameH.Width = 1.820866!
        '
        'powerdateH
        '
        Me.powerdateH.Height = 0.8794333!
        Me.powerdateH.HyperLink = Nothing
        Me.powerdateH.Left = 1.845472!
        Me.powerdateH.Name = "powerdateH"
        Me.powerdateH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.powerdateH.Text = "Power Analysis"
        Me.powerdateH.Top = 0.031!
        Me.powerdateH.Width = 0.7455708!
        '
        'currentdateH
        '
        Me.currentdateH.Height = 0.8794333!
        Me.currentdateH.HyperLink = Nothing
        Me.currentdateH.Left = 2.591043!
        Me.currentdateH.Name = "currentdateH"
        Me.currentdateH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.currentdateH.Text = "Current Analysis"
        Me.currentdateH.Top = 0.031!
        Me.currentdateH.Width = 0.8125!
        '
        'voltageH
        '
        Me.voltageH.Height = 0.25!
        Me.voltageH.HyperLink = Nothing
        Me.voltageH.Left = 3.428149!
        Me.voltageH.Name = "voltageH"
        Me.voltageH.Style = "background-color: infobackground; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; text-decoration: none"
        Me.voltageH.Text = "Voltage                           Current"
        Me.voltageH.Top = 0.031!
        Me.voltageH.Width = 3.5625!
        '
        'voltageavgH
        '
        Me.voltageavgH.Height = 0.6358268!
        Me.voltageavgH.HyperLink = Nothing
        Me.voltageavgH.Left = 3.428149!
        Me.voltageavgH.Name = "voltageavgH"
        Me.voltageavgH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.voltageavgH.Text = "Avg."
        Me.voltageavgH.Top = 0.25!
        Me.voltageavgH.Width = 0.5625!
        '
        'voltageimbalH
        '
        Me.voltageimbalH.Height = 0.6358268!
        Me.voltageimbalH.HyperLink = Nothing
        Me.voltageimbalH.Left = 3.990649!
        Me.voltageimbalH.Name = "voltageimbalH"
        Me.voltageimbalH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.voltageimbalH.Text = "Imbal."
        Me.voltageimbalH.Top = 0.25!
        Me.voltageimbalH.Width = 0.4876971!
        '
        'voltagecfH
        '
        Me.voltagecfH.Height = 0.6358268!
        Me.voltagecfH.HyperLink = Nothing
        Me.voltagecfH.Left = 4.49065!
        Me.voltagecfH.Name = "voltagecfH"
        Me.voltagecfH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.voltagecfH.Text = "CF"
        Me.voltagecfH.Top = 0.25!
        Me.voltagecfH.Width = 0.4375!
        '
        'voltagethdH
        '
        Me.voltagethdH.Height = 0.6358268!
        Me.voltagethdH.HyperLink = Nothing
        Me.voltagethdH.Left = 4.92815!
        Me.voltagethdH.Name = "voltagethdH"
        Me.voltagethdH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.voltagethdH.Text = "THD"
        Me.voltagethdH.Top = 0.25!
        Me.voltagethdH.Width = 0.4375!
        '
        'currentavgH
        '
        Me.currentavgH.Height = 0.6358268!
        Me.currentavgH.HyperLink = Nothing
        Me.currentavgH.Left = 5.36565!
        Me.currentavgH.Name = "currentavgH"
        Me.currentavgH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.currentavgH.Text = "Avg."
        Me.currentavgH.Top = 0.25!
        Me.currentavgH.Width = 0.5!
        '
        'currentflaL
        '
        Me.currentflaL.Height = 0.6358268!
        Me.currentflaL.HyperLink = Nothing
        Me.currentflaL.Left = 5.86565!
        Me.currentflaL.Name = "currentflaL"
        Me.currentflaL.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.currentflaL.Text = "%FLA"
        Me.currentflaL.Top = 0.25!
        Me.currentflaL.Width = 0.6058068!
        '
        'currentimbalH
        '
        Me.currentimbalH.Height = 0.6358268!
        Me.currentimbalH.HyperLink = Nothing
        Me.currentimbalH.Left = 6.471457!
        Me.currentimbalH.Name = "currentimbalH"
        Me.currentimbalH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; vertical-align: middle"
        Me.currentimbalH.Text = "Imbal."
        Me.currentimbalH.Top = 0.25!
        Me.currentimbalH.Width = 0.5191927!
        '
        'pfH
        '
        Me.pfH.Height = 0.8794333!
        Me.pfH.HyperLink = Nothing
        Me.pfH.Left = 6.990653!
        Me.pfH.Name = "pfH"
        Me.pfH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.pfH.Text = "PF"
        Me.pfH.Top = 0.031!
        Me.pfH.Width = 0.4375!
        '
        'effH
        '
        Me.effH.Height = 0.8794333!
        Me.effH.HyperLink = Nothing
        Me.effH.Left = 7.490653!
        Me.effH.Name = "effH"
        Me.effH.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.effH.Text = "Eff."
        Me.effH.Top = 0.031!
        Me.effH.Width = 0.3833666!
        '
        'impedimbalH
        '
        Me.impedimbalH.Height = 0.8794333!
        Me.impedimbalH.HyperLink = Nothing
        Me.impedimbalH.Left = 7.898625!
        Me.impedimbalH.Name = "impedimbalH"
        Me.impedimbalH.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.impedimbalH.Text = "Impedance Imbalance"
        Me.impedimbalH.Top = 0.031!
        Me.impedimbalH.Width = 0.9842521!
        '
        'conditioncodeL
        '
        Me.conditioncodeL.Height = 0.8794333!
        Me.conditioncodeL.HyperLink = Nothing
        Me.conditioncodeL.Left = 9.4375!
        Me.conditioncodeL.Name = "conditioncodeL"
        Me.conditioncodeL.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.conditioncodeL.Text = "Condition Code"
        Me.conditioncodeL.Top = 0.031!
        Me.conditioncodeL.Width = 0.75!
        '
        'currentdeltadbL
        '
        Me.currentdeltadbL.Height = 0.8794333!
        Me.currentdeltadbL.HyperLink = Nothing
        Me.currentdeltadbL.Left = 8.9375!
        Me.currentdeltadbL.Name = "currentdeltadbL"
        Me.currentdeltadbL.Style = "background-color: White; font-family: Microsoft Sans Serif; font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.currentdeltadbL.Text = "Delta DB"
        Me.currentdeltadbL.Top = 0.031!
        Me.currentdeltadbL.Width = 0.5!
        '
        'Line3
        '
        Me.Line3.Height = 0!
        Me.Line3.Left = 0!
        Me.Line3.LineWeight = 3.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 0!
        Me.Line3.Width = 10.2!
        Me.Line3.X1 = 0!
        Me.Line3.X2 = 10.2!
        Me.Line3.Y1 = 0!
        Me.Line3.Y2 = 0!
        '
        'Line5
        '
        Me.Line5.Height = 0!
        Me.Line5.Left = 0!
        Me.Line5.LineWeight = 3.0!
        Me.Line5.Name = "Line5"
        Me.Line5.Top = 0.8757382!
        Me.Line5.Width = 10.2!
        Me.Line5.X1 = 0!
        Me.Line5.X2 = 10.2!
        Me.Line5.Y1 = 0.8757382!
        Me.Line5.Y2 = 0.8757382!
        '
        'assetname
        '
        Me.assetname.Height = 0.25!
        Me.assetname.HyperLink = Nothing
        Me.assetname.Left = 0!
        Me.assetname.Name = "assetname"
        Me.assetname.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.assetname.Text = ""
        Me.assetname.Top = 0.8757382!
        Me.assetname.Width = 1.845472!
        '
        'powerdate
        '
        Me.powerdate.Height = 0.25!
        Me.powerdate.HyperLink = Nothing
        Me.powerdate.Left = 1.845472!
        Me.powerdate.Name = "powerdate"
        Me.powerdate.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.powerdate.Text = ""
        Me.powerdate.Top = 0.8754882!
        Me.powerdate.Width = 0.7701771!
        '
        'currentdate
        '
        Me.currentdate.Height = 0.25!
        Me.currentdate.HyperLink = Nothing
        Me.currentdate.Left = 2.615649!
        Me.currentdate.Name = "currentdate"
        Me.currentdate.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.currentdate.Text = ""
        Me.currentdate.Top = 0.8754882!
        Me.currentdate.Width = 0.8125!
        '
        'voltageavg
        '
        Me.voltageavg.Height = 0.25!
        Me.voltageavg.HyperLink = Nothing
        Me.voltageavg.Left = 3.428149!
        Me.voltageavg.Name = "voltageavg"
        Me.voltageavg.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.voltageavg.Text = ""
        Me.voltageavg.Top = 0.8754882!
        Me.voltageavg.Width = 0.5625!
        '
        'voltageimbal
        '
        Me.voltageimbal.Height = 0.25!
        Me.voltageimbal.HyperLink = Nothing
        Me.voltageimbal.Left = 3.990649!
        Me.voltageimbal.Name = "voltageimbal"
        Me.voltageimbal.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.voltageimbal.Text = ""
        Me.voltageimbal.Top = 0.8754882!
        Me.voltageimbal.Width = 0.5!
        '
        'voltagecf
        '
        Me.voltagecf.Height = 0.25!
        Me.voltagecf.HyperLink = Nothing
        Me.voltagecf.Left = 4.49065!
        Me.voltagecf.Name = "voltagecf"
        Me.voltagecf.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.voltagecf.Text = ""
        Me.voltagecf.Top = 0.8754882!
        Me.voltagecf.Width = 0.4375!
        '
        'voltagethd
        '
        Me.voltagethd.Height = 0.25!
        Me.voltagethd.HyperLink = Nothing
        Me.voltagethd.Left = 4.92815!
        Me.voltagethd.Name = "voltagethd"
        Me.voltagethd.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.voltagethd.Text = ""
        Me.voltagethd.Top = 0.8754882!
        Me.voltagethd.Width = 0.4375!
        '
        'currentavg
        '
        Me.currentavg.Height = 0.25!
        Me.currentavg.HyperLink = Nothing
        Me.currentavg.Left = 5.36565!
        Me.currentavg.Name = "currentavg"
        Me.currentavg.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.currentavg.Text = ""
        Me.currentavg.Top = 0.8754882!
        Me.currentavg.Width = 0.5!
        '
        'currentFLA
        '
        Me.currentFLA.Height = 0.25!
        Me.currentFLA.HyperLink = Nothing
        Me.currentFLA.Left = 5.86565!
        Me.currentFLA.Name = "currentFLA"
        Me.currentFLA.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.currentFLA.Text = ""
        Me.currentFLA.Top = 0.8754882!
        Me.currentFLA.Width = 0.6058068!
        '
        'currentimbal
        '
        Me.currentimbal.Height = 0.25!
        Me.currentimbal.HyperLink = Nothing
        Me.currentimbal.Left = 6.471457!
        Me.currentimbal.Name = "currentimbal"
        Me.currentimbal.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.currentimbal.Text = ""
        Me.currentimbal.Top = 0.8754882!
        Me.currentimbal.Width = 0.5191927!
        '
        'pf
        '
        Me.pf.Height = 0.25!
        Me.pf.HyperLink = Nothing
        Me.pf.Left = 6.990653!
        Me.pf.Name = "pf"
        Me.pf.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.pf.Text = ""
        Me.pf.Top = 0.8754882!
        Me.pf.Width = 0.4375!
        '
        'eff
        '
        Me.eff.Height = 0.25!
        Me.eff.HyperLink = Nothing
        Me.eff.Left = 7.428153!
        Me.eff.Name = "eff"
        Me.eff.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.eff.Text = ""
        Me.eff.Top = 0.8754882!
        Me.eff.Width = 0.4458661!
        '
        'impedimbal
        '
        Me.impedimbal.Height = 0.25!
        Me.impedimbal.HyperLink = Nothing
        Me.impedimbal.Left = 7.874014!
        Me.impedimbal.Name = "impedimbal"
        Me.impedimbal.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.impedimbal.Text = ""
        Me.impedimbal.Top = 0.8754882!
        Me.impedimbal.Width = 1.033465!
        '
        'currentdeltadb
        '
        Me.currentdeltadb.Height = 0.25!
        Me.currentdeltadb.HyperLink = Nothing
        Me.currentdeltadb.Left = 8.907479!
        Me.currentdeltadb.Name = "currentdeltadb"
        Me.currentdeltadb.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.currentdeltadb.Text = ""
        Me.currentdeltadb.Top = 0.8754882!
        Me.currentdeltadb.Width = 0.5300198!
        '
        'conditioncode
        '
        Me.conditioncode.Height = 0.25!
        Me.conditioncode.HyperLink = Nothing
        Me.conditioncode.Left = 9.4375!
        Me.conditioncode.Name = "conditioncode"
        Me.conditioncode.Style = "font-size: 8pt; text-align: center; vertical-align: bottom"
        Me.conditioncode.Text = ""
        Me.conditioncode.Top = 0.8754882!
        Me.conditioncode.Width = 0.75!
        '
        'noteL
        '
        Me.noteL.Height = 0.25!
        Me.noteL.HyperLink = Nothing
        Me.noteL.Left = 3.9375!
        Me.noteL.Name = "noteL"
        Me.noteL.Style = "background-color: buttonface; font-family: Microsoft Sans Serif; font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle"
        Me.noteL.Text = "*  = Alert,  **  = Alarm"
        Me.noteL.Top = 5.75!
        Me.noteL.Visible = False
        Me.noteL.Width = 2.0!
        '
        'EmaxSummaryReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 10.21875!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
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
        CType(Me.currentflaL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentimbalH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pfH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.effH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.impedimbalH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.conditioncodeL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currentdeltadbL, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub
End Class

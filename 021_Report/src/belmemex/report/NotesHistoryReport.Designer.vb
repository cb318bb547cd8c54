Option Strict Off
Option Explicit On

Imports belmemex.util
Namespace belmemex.report
Partial Public Class NotesHistoryReport
    Inherits Global.Report.belmemex.report.BaseReport

    Public Sub New()
        MyBase.New()

        'This call is required by the ActiveReports Designer
        InitializeComponent()

        ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
    End Sub

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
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
    Private AssetNamelbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private LocationNamelbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private LocationName As GrapeCity.ActiveReports.SectionReportModel.Label
    Private CreateDatelbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private user As GrapeCity.ActiveReports.SectionReportModel.Label
    Private AssetName As GrapeCity.ActiveReports.SectionReportModel.Label
    Private CreateDate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Noteslbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private LocationLine As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Userlbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private AssetConditionlbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private AssetCondition As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Titlelbl As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lblSubject As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Notes As GrapeCity.ActiveReports.SectionReportModel.Label

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NotesHistoryReport))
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
        Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.AssetNamelbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.LocationNamelbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.LocationName = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.CreateDatelbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.user = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.AssetName = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.CreateDate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Noteslbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.LocationLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Userlbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.AssetConditionlbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.AssetCondition = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Titlelbl = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lblSubject = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Notes = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submitterL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.submitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.descL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.desc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rptdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AssetNamelbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocationNamelbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocationName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateDatelbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.user, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AssetName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CreateDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Noteslbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Userlbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AssetConditionlbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AssetCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Titlelbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblSubject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Notes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line3, Me.AssetNamelbl, Me.LocationNamelbl, Me.LocationName, Me.CreateDatelbl, Me.user, Me.AssetName, Me.CreateDate, Me.Noteslbl, Me.LocationLine, Me.Userlbl, Me.AssetConditionlbl, Me.AssetCondition, Me.Titlelbl, Me.lblSubject, Me.Notes})
        Me.Detail.Height = 1.1!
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
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'Line1
        '
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0.05!
        Me.Line1.LineWeight = 4.0!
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
        Me.Line2.Left = 0.0625!
        Me.Line2.LineWeight = 4.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 1.0!
        Me.Line2.Width = 7.5!
        Me.Line2.X1 = 0.0625!
        Me.Line2.X2 = 7.5625!
        Me.Line2.Y1 = 1.0!
        Me.Line2.Y2 = 1.0!
        '
        'summaryL
        '
        Me.summaryL.Height = 0.375!
        Me.summaryL.HyperLink = Nothing
        Me.summaryL.Left = 0.052!
        Me.summaryL.Name = "summaryL"
        Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
        Me.summaryL.Text = "Asset Message History Report"
        Me.summaryL.Top = 0.0!
        Me.summaryL.Width = 7.25607!
        '
        'submitterL
        '
        Me.submitterL.Height = 0.25!
        Me.submitterL.HyperLink = Nothing
        Me.submitterL.Left = 0.0625!
        Me.submitterL.Name = "submitterL"
        Me.submitterL.Style = "font-size: 11.25pt; font-weight: bold; ddo-char-set: 0"
        Me.submitterL.Text = "Submitted By:"
        Me.submitterL.Top = 0.375!
        Me.submitterL.Width = 2.767224!
        '
        'submitter
        '
        Me.submitter.Height = 0.2519685!
        Me.submitter.HyperLink = Nothing
        Me.submitter.Left = 0.07381889!
        Me.submitter.Name = "submitter"
        Me.submitter.Style = "white-space: inherit"
        Me.submitter.Text = ""
        Me.submitter.Top = 0.6397638!
        Me.submitter.Width = 2.780512!
        '
        'descL
        '
        Me.descL.Height = 0.25!
        Me.descL.HyperLink = Nothing
        Me.descL.Left = 3.0!
        Me.descL.Name = "descL"
        Me.descL.Style = "font-size: 11.25pt; font-weight: bold; ddo-char-set: 0"
        Me.descL.Text = "Description:"
        Me.descL.Top = 0.375!
        Me.descL.Width = 2.511811!
        '
        'desc
        '
        Me.desc.Height = 0.2519685!
        Me.desc.HyperLink = Nothing
        Me.desc.Left = 3.001969!
        Me.desc.Name = "desc"
        Me.desc.Style = "white-space: inherit"
        Me.desc.Text = ""
        Me.desc.Top = 0.6151575!
        Me.desc.Width = 2.534449!
        '
        'rptdateL
        '
        Me.rptdateL.Height = 0.25!
        Me.rptdateL.HyperLink = Nothing
        Me.rptdateL.Left = 5.75!
        Me.rptdateL.Name = "rptdateL"
        Me.rptdateL.Style = "font-size: 11.25pt; font-weight: bold; ddo-char-set: 0"
        Me.rptdateL.Text = "Date:"
        Me.rptdateL.Top = 0.375!
        Me.rptdateL.Width = 1.508858!
        '
        'rptdate
        '
        Me.rptdate.Height = 0.2519685!
        Me.rptdate.HyperLink = Nothing
        Me.rptdate.Left = 5.757874!
        Me.rptdate.Name = "rptdate"
        Me.rptdate.Style = "white-space: nowrap"
        Me.rptdate.Text = ""
        Me.rptdate.Top = 0.6151575!
        Me.rptdate.Width = 1.79626!
        '
        'Line3
        '
        Me.Line3.Height = 0.0!
        Me.Line3.Left = 0.125!
        Me.Line3.LineWeight = 4.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 0.5246062!
        Me.Line3.Visible = False
        Me.Line3.Width = 7.5!
        Me.Line3.X1 = 0.125!
        Me.Line3.X2 = 7.625!
        Me.Line3.Y1 = 0.5246062!
        Me.Line3.Y2 = 0.5246062!
        '
        'AssetNamelbl
        '
        Me.AssetNamelbl.Height = 0.25!
        Me.AssetNamelbl.HyperLink = Nothing
        Me.AssetNamelbl.Left = 0.0625!
        Me.AssetNamelbl.Name = "AssetNamelbl"
        Me.AssetNamelbl.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.AssetNamelbl.Text = "Asset Name:"
        Me.AssetNamelbl.Top = -1.46665E-09!
        Me.AssetNamelbl.Width = 1.487697!
        '
        'LocationNamelbl
        '
        Me.LocationNamelbl.Height = 0.25!
        Me.LocationNamelbl.HyperLink = Nothing
        Me.LocationNamelbl.Left = 0.0625!
        Me.LocationNamelbl.Name = "LocationNamelbl"
        Me.LocationNamelbl.Style = "font-size: 10.2pt; font-weight: bold; text-align: center; vertical-align: middle"
        Me.LocationNamelbl.Text = "Location:"
        Me.LocationNamelbl.Top = 0.2746063!
        Me.LocationNamelbl.Visible = False
        Me.LocationNamelbl.Width = 1.118602!
        '
        'LocationName
        '
        Me.LocationName.Height = 0.25!
        Me.LocationName.HyperLink = Nothing
        Me.LocationName.Left = 1.181102!
        Me.LocationName.Name = "LocationName"
        Me.LocationName.Style = "font-size: 9.75pt; font-weight: normal; text-align: left; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.LocationName.Text = ""
        Me.LocationName.Top = 0.2746063!
        Me.LocationName.Visible = False
        Me.LocationName.Width = 4.131398!
        '
        'CreateDatelbl
        '
        Me.CreateDatelbl.Height = 0.2!
        Me.CreateDatelbl.HyperLink = Nothing
        Me.CreateDatelbl.Left = 4.453741!
        Me.CreateDatelbl.MultiLine = False
        Me.CreateDatelbl.Name = "CreateDatelbl"
        Me.CreateDatelbl.Style = "font-size: 10.25pt; font-weight: bold; text-align: right; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.CreateDatelbl.Text = "Create Date:"
        Me.CreateDatelbl.Top = 0.7135826!
        Me.CreateDatelbl.Visible = False
        Me.CreateDatelbl.Width = 1.257882!
        '
        'user
        '
        Me.user.Height = 0.2!
        Me.user.HyperLink = Nothing
        Me.user.Left = 0.9596459!
        Me.user.Name = "user"
        Me.user.Style = "font-size: 9.75pt; font-weight: normal; text-align: left; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.user.Text = ""
        Me.user.Top = 0.7121062!
        Me.user.Visible = False
        Me.user.Width = 3.494095!
        '
        'AssetName
        '
        Me.AssetName.Height = 0.25!
        Me.AssetName.HyperLink = Nothing
        Me.AssetName.Left = 1.550197!
        Me.AssetName.Name = "AssetName"
        Me.AssetName.Style = "font-size: 9.75pt; font-weight: normal; text-align: left; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.AssetName.Text = ""
        Me.AssetName.Top = -1.46665E-09!
        Me.AssetName.Visible = False
        Me.AssetName.Width = 3.001969!
        '
        'CreateDate
        '
        Me.CreateDate.Height = 0.2!
        Me.CreateDate.HyperLink = Nothing
        Me.CreateDate.Left = 5.708662!
        Me.CreateDate.Name = "CreateDate"
        Me.CreateDate.Style = "font-size: 9.75pt; font-weight: normal; text-align: left; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.CreateDate.Text = ""
        Me.CreateDate.Top = 0.7121062!
        Me.CreateDate.Visible = False
        Me.CreateDate.Width = 1.666338!
        '
        'Noteslbl
        '
        Me.Noteslbl.Height = 0.2!
        Me.Noteslbl.HyperLink = Nothing
        Me.Noteslbl.Left = 0.0625!
        Me.Noteslbl.Name = "Noteslbl"
        Me.Noteslbl.Style = "font-size: 10.25pt; font-weight: bold; text-align: center; vertical-align: top; wh" & _
    "ite-space: nowrap; ddo-char-set: 1"
        Me.Noteslbl.Text = "Message:"
        Me.Noteslbl.Top = 0.8996062!
        Me.Noteslbl.Visible = False
        Me.Noteslbl.Width = 0.8971459!
        '
        'LocationLine
        '
        Me.LocationLine.Height = 0.0!
        Me.LocationLine.Left = 0.125!
        Me.LocationLine.LineWeight = 1.0!
        Me.LocationLine.Name = "LocationLine"
        Me.LocationLine.Top = 1.087106!
        Me.LocationLine.Visible = False
        Me.LocationLine.Width = 7.175!
        Me.LocationLine.X1 = 0.125!
        Me.LocationLine.X2 = 7.3!
        Me.LocationLine.Y1 = 1.087106!
        Me.LocationLine.Y2 = 1.087106!
        '
        'Userlbl
        '
        Me.Userlbl.Height = 0.2!
        Me.Userlbl.HyperLink = Nothing
        Me.Userlbl.Left = 0.07381889!
        Me.Userlbl.Name = "Userlbl"
        Me.Userlbl.Style = "font-size: 10.25pt; font-weight: bold; text-align: center; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.Userlbl.Text = "User:"
        Me.Userlbl.Top = 0.7121062!
        Me.Userlbl.Visible = False
        Me.Userlbl.Width = 0.8858271!
        '
        'AssetConditionlbl
        '
        Me.AssetConditionlbl.Height = 0.25!
        Me.AssetConditionlbl.HyperLink = Nothing
        Me.AssetConditionlbl.Left = 4.552166!
        Me.AssetConditionlbl.Name = "AssetConditionlbl"
        Me.AssetConditionlbl.Style = "font-size: 10.25pt; font-weight: bold; text-align: right; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.AssetConditionlbl.Text = "Asset Condition:"
        Me.AssetConditionlbl.Top = 0.0246063!
        Me.AssetConditionlbl.Visible = False
        Me.AssetConditionlbl.Width = 1.627953!
        '
        'AssetCondition
        '
        Me.AssetCondition.Height = 0.25!
        Me.AssetCondition.HyperLink = Nothing
        Me.AssetCondition.Left = 6.176181!
        Me.AssetCondition.Name = "AssetCondition"
        Me.AssetCondition.Style = "font-size: 9.75pt; font-weight: bold; text-align: center; vertical-align: middle;" & _
    " white-space: nowrap"
        Me.AssetCondition.Text = ""
        Me.AssetCondition.Top = 0.0246063!
        Me.AssetCondition.Visible = False
        Me.AssetCondition.Width = 1.261319!
        '
        'Titlelbl
        '
        Me.Titlelbl.Height = 0.2!
        Me.Titlelbl.HyperLink = Nothing
        Me.Titlelbl.Left = 0.0625!
        Me.Titlelbl.Name = "Titlelbl"
        Me.Titlelbl.Style = "font-size: 10.25pt; font-weight: bold; text-align: center; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.Titlelbl.Text = "Subject:"
        Me.Titlelbl.Top = 0.5246062!
        Me.Titlelbl.Visible = False
        Me.Titlelbl.Width = 0.8971459!
        '
        'lblSubject
        '
        Me.lblSubject.Height = 0.2!
        Me.lblSubject.HyperLink = Nothing
        Me.lblSubject.Left = 0.9596459!
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Style = "font-size: 9.75pt; font-weight: normal; text-align: left; vertical-align: middle;" & _
    " white-space: nowrap; ddo-char-set: 1"
        Me.lblSubject.Text = ""
        Me.lblSubject.Top = 0.5246062!
        Me.lblSubject.Visible = False
        Me.lblSubject.Width = 6.415354!
        '
        'Notes
        '
        Me.Notes.Height = 0.2!
        Me.Notes.HyperLink = Nothing
        Me.Notes.Left = 0.9596459!
        Me.Notes.Name = "Notes"
        Me.Notes.Style = "font-size: 9.75pt; font-weight: normal; text-align: left; vertical-align: top; whi" & _
    "te-space: inherit; ddo-char-set: 1"
        Me.Notes.Text = ""
        Me.Notes.Top = 0.8996062!
        Me.Notes.Visible = False
        Me.Notes.Width = 6.415354!
        '
        'NotesHistoryReport
        '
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
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold" & _
                    "; font-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bol" & _
                    "d; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold" & _
                    "; font-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submitterL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.submitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.descL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.desc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rptdateL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rptdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AssetNamelbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocationNamelbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocationName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateDatelbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.user, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AssetName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CreateDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Noteslbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Userlbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AssetConditionlbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AssetCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Titlelbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblSubject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Notes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
End Namespace

''' <summary>
'''Summary description for FaultZoneReport.
''' </summary>
#Region "Class_Help"
'''<help>
''' <share>1</share>
''' <name>Report.FaultZoneReport</name>
''' <guid>3732</guid>
'''<desc>
'''O.T.F报表
'''</desc>
'''</help>
#End Region
Public Class FaultZoneReport
    Inherits Global.Report.belmemex.report.BaseReport


    Public Label32 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label33 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label34 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label35 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label54 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label55 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label56 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label57 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Spread2 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Spread1 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)
    End Sub

#Region "ActiveReports 设计器生成的代码"

    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FaultZoneReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter
        Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label54 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label55 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label56 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label57 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line
        Me.Spread2 = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.Spread1 = New GrapeCity.ActiveReports.SectionReportModel.Picture
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Spread2, Me.Spread1})
        Me.Detail.Height = 5.020833!
        Me.Detail.Name = "Detail"
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label54, Me.Label55, Me.Label56, Me.Label57, Me.Line1})
        Me.PageHeader.Height = 1.0!
        Me.PageHeader.Name = "PageHeader"
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line2, Me.Label42, Me.Label43})
        Me.PageFooter.Height = 1.975!
        Me.PageFooter.Name = "PageFooter"
        '
        'Label32
        '
        Me.Label32.Height = 0.1875!
        Me.Label32.HyperLink = Nothing
        Me.Label32.Left = 0.0!
        Me.Label32.Name = "Label32"
        Me.Label32.Style = "text-align: right"
        Me.Label32.Text = "Label32"
        Me.Label32.Top = 0.5000001!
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
        Me.Label33.Top = 0.5000001!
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
        Me.Label34.Top = 0.5000001!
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
        Me.Label35.Top = 0.5000001!
        Me.Label35.Width = 1.875!
        '
        'Label54
        '
        Me.Label54.Height = 0.1875!
        Me.Label54.HyperLink = Nothing
        Me.Label54.Left = 0.0!
        Me.Label54.Name = "Label54"
        Me.Label54.Style = "text-align: right"
        Me.Label54.Text = "Label54"
        Me.Label54.Top = 0.3125!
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
        Me.Label55.Top = 0.3125!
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
        Me.Label56.Top = 0.6874999!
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
        Me.Label57.Top = 0.6874999!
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
        'Spread2
        '
        Me.Spread2.Height = 5.227999!
        Me.Spread2.ImageData = Nothing
        Me.Spread2.Left = 0.0!
        Me.Spread2.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread2.Name = "Spread2"
        Me.Spread2.Top = 0.0!
        Me.Spread2.Width = 7.625!
        '
        'Spread1
        '
        Me.Spread1.Height = 5.227999!
        Me.Spread1.ImageData = Nothing
        Me.Spread1.Left = 7.625!
        Me.Spread1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread1.Name = "Spread1"
        Me.Spread1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Spread1.Top = 0.0!
        Me.Spread1.Width = 2.125!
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
        Me.Label43.Height = 1.937!
        Me.Label43.HyperLink = Nothing
        Me.Label43.Left = 0.8125!
        Me.Label43.Name = "Label43"
        Me.Label43.Style = ""
        Me.Label43.Text = "Label43"
        Me.Label43.Top = 0.0625!
        Me.Label43.Width = 8.687!
        '
        'FaultZoneReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 9.5!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" & _
                    "nt-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bo" & _
                    "ld; font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" & _
                    "nt-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

    ''' <summary>
    ''' 使用Image属性设置或获取spread1的图片
    ''' </summary>
    Public Property ImageSpread1() As System.Drawing.Image
        Get
            Return Me.Spread1.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me.Spread1.Image = value
        End Set
    End Property

    ''' <summary>
    ''' 使用Image属性设置或获取spread2的图片
    ''' </summary>
    Public Property ImageSpread2() As System.Drawing.Image
        Get
            Return Me.Spread2.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me.Spread2.Image = value
        End Set
    End Property

    ''' <summary>
    ''' 设置spread1的尺寸时，计算出相应的的图片的宽和高
    ''' </summary>
    ''' <returns>返回图片的宽和高</returns>
    ReadOnly Property SizeSpread1() As System.Drawing.Size
        Get
            Dim result As New System.Drawing.Size(Spread1.Width * Spread1.Image.HorizontalResolution, Spread1.Height * Spread1.Image.VerticalResolution)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 设置spread2的尺寸时，计算出相应的的图片的宽和高
    ''' </summary>
    ''' <returns>返回图片的宽和高</returns>
    ReadOnly Property SizeSpread2() As System.Drawing.Size
        Get
            Dim result As New System.Drawing.Size(Spread2.Width * Spread2.Image.HorizontalResolution, Spread2.Height * Spread2.Image.VerticalResolution)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' 初始化,设置横向，初始化两张图片
    ''' </summary>
    Public Sub reportinitialize()
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.ImageSpread1 = New System.Drawing.Bitmap(1, 1)
        Me.ImageSpread2 = New System.Drawing.Bitmap(1, 1)
    End Sub

    Public Function getMaxPrintableRows(ByRef fps As FarPoint.Win.Spread.FpSpread) As Integer
        Dim img As System.Drawing.Image = Me.Spread2.Image
        Dim gph As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img)
        Dim rcDisplay As New System.Drawing.Rectangle(0, 0, Me.Spread2.Width * img.HorizontalResolution, Me.Spread2.Height * img.VerticalResolution)

        Dim iMaxRow As Integer = fps.ActiveSheet.RowCount - 1
        Dim iMaxPrintableRows As Integer
        Dim lRowVisible As New ArrayList '辅助行可见数组

        If (iMaxRow < 0) Then
            gph.Dispose()
            Return 0
        End If

        For i As Integer = iMaxRow To 0 Step -1 'to false

            If (fps.GetOwnerPrintPageCount(gph, rcDisplay, fps.ActiveSheetIndex) <= 1) Then
                iMaxPrintableRows = i
                Exit For
            End If

            lRowVisible.Add(fps.ActiveSheet.Rows(i).Visible)
            fps.ActiveSheet.Rows(i).Visible = False

        Next

        For i As Integer = 0 To (lRowVisible.Count - 1) 'loop back

            fps.ActiveSheet.Rows(iMaxRow - i).Visible = lRowVisible(i)

        Next
        gph.Dispose()
        Return iMaxPrintableRows
    End Function

    Public Function getMaxPrintableColumns(ByRef fps As FarPoint.Win.Spread.FpSpread) As Integer
        Dim img As System.Drawing.Image = Me.Spread2.Image
        Dim gph As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img)
        Dim rcDisplay As New System.Drawing.Rectangle(0, 0, Me.Spread2.Width * img.HorizontalResolution, Me.Spread2.Height * img.VerticalResolution)

        Dim iMaxCol As Integer = fps.ActiveSheet.ColumnCount - 1
        Dim iMaxPrintableColumns As Integer
        Dim lColVisible As New ArrayList '辅助列可见数组

        If (iMaxCol < 0) Then
            gph.Dispose()
            Return 0
        End If

        For i As Integer = iMaxCol To 0 Step -1 'to false

            If (fps.GetOwnerPrintPageCount(gph, rcDisplay, fps.ActiveSheetIndex) <= 1) Then
                iMaxPrintableColumns = i
                Exit For
            End If

            lColVisible.Add(fps.ActiveSheet.Columns(i).Visible)
            fps.ActiveSheet.Columns(i).Visible = False

        Next

        For i As Integer = 0 To (lColVisible.Count - 1) 'loop back

            fps.ActiveSheet.Columns(iMaxCol - i).Visible = lColVisible(i)

        Next
        gph.Dispose()
        Return iMaxPrintableColumns
    End Function
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format

    End Sub
End Class

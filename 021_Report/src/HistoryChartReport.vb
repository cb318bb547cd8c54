' Builds a landscape section report with one large picture on the left of the detail band and two
' smaller pictures and text labels on its right; header and footer texts are translated when the
' report is constructed. Callers pass images in through the image properties. Picture sizes in
' pixels are inches times image resolution, so reportinitialize, or some other image assignment,
' must run before the size properties or fit functions are read. The fit functions hide trailing
' rows or columns of a spreadsheet until it prints on one page of the large picture, then restore
' their visibility.
Imports System.ComponentModel
Imports GrapeCity.ActiveReports
Imports belmemex.util.CurveData
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports System.Text

Imports FarPoint.Win.Spread

Imports GrapeCity.ActiveReports.Export.Pdf
Imports belmemex.report.graph
Imports belmemex.util
Imports SpreadSheetLib
Imports Report.belmemex.report

''' <summary>
''' Landscape paper 11 by 8.5 inches with half-inch margins leaves 7.5 inches of height, which the
''' header (1.0), detail (6.0) and footer (0.5) bands fill exactly.
''' </summary>
Public Class HistoryChartReport
    Inherits BaseReport

    Private isFaultZoneReport As Boolean = False
    Public Sub New()
        Me.InitializeComponent()

        ' Runs after InitializeComponent because the sections and their controls must exist before
        ' their text can be translated.
        ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)

    End Sub
    Public Label32 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label33 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label34 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label35 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label54 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label55 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label56 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label57 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label38 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label39 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line As GrapeCity.ActiveReports.SectionReportModel.Line
    ''' <summary>
    ''' Spread1, Spread2 and Spread3 are picture controls, not spreadsheets. Spread2 fills the
    ''' detail band at 7.625 by 6 inches, and Spread1 and Spread3 sit to its right, starting 2 and 4
    ''' inches down.
    ''' </summary>
    Public Spread2 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Spread1 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Spread3 As GrapeCity.ActiveReports.SectionReportModel.Picture
    Public Label4 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label5 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label45 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label44 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label14 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line
    Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
    Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoryChartReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.Spread2 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Spread1 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Spread3 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
        Me.Label4 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label5 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label45 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label44 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label14 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label54 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label55 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label56 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label57 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Label38 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label39 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Line = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
        CType(Me.Spread2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spread3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Spread2, Me.Spread1, Me.Spread3, Me.Label4, Me.Label5, Me.Label45, Me.Label44, Me.Label14})
        Me.Detail.Height = 6.0!
        Me.Detail.Name = "Detail"
        '
        'Spread2
        '
        Me.Spread2.Height = 6.0!
        Me.Spread2.ImageData = Nothing
        Me.Spread2.Left = 0.0!
        Me.Spread2.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread2.Name = "Spread2"
        Me.Spread2.Top = 0.0!
        Me.Spread2.Width = 7.625!
        '
        'Spread1
        '
        Me.Spread1.Height = 2.0!
        Me.Spread1.ImageData = Nothing
        Me.Spread1.Left = 7.625!
        Me.Spread1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread1.Name = "Spread1"
        Me.Spread1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
        Me.Spread1.Top = 2.0!
        Me.Spread1.Width = 1.875!
        '
        'Spread3
        '
        Me.Spread3.Height = 2.0!
        Me.Spread3.ImageData = Nothing
        Me.Spread3.Left = 7.625!
        Me.Spread3.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Spread3.Name = "Spread3"
        Me.Spread3.Top = 4.0!
        Me.Spread3.Width = 1.875!
        '
        'Label4
        '
        Me.Label4.Height = 0.1875!
        Me.Label4.HyperLink = Nothing
        Me.Label4.Left = 7.875!
        Me.Label4.Name = "Label4"
        Me.Label4.Style = "text-align: center; vertical-align: middle"
        Me.Label4.Text = ""
        Me.Label4.Top = 0.8125!
        Me.Label4.Width = 1.375!
        '
        'Label5
        '
        Me.Label5.Height = 0.1875!
        Me.Label5.HyperLink = Nothing
        Me.Label5.Left = 8.0!
        Me.Label5.Name = "Label5"
        Me.Label5.Style = "text-align: center; vertical-align: middle"
        Me.Label5.Text = ""
        Me.Label5.Top = 1.125!
        Me.Label5.Width = 1.125!
        '
        'Label45
        '
        Me.Label45.Height = 0.1875!
        Me.Label45.HyperLink = Nothing
        Me.Label45.Left = 7.75!
        Me.Label45.Name = "Label45"
        Me.Label45.Style = "text-align: center"
        Me.Label45.Text = ""
        Me.Label45.Top = 0.25!
        Me.Label45.Width = 1.5625!
        '
        'Label44
        '
        Me.Label44.Height = 0.1875!
        Me.Label44.HyperLink = Nothing
        Me.Label44.Left = 8.0625!
        Me.Label44.Name = "Label44"
        Me.Label44.Style = "text-align: center"
        Me.Label44.Text = ""
        Me.Label44.Top = 0.5!
        Me.Label44.Width = 1.0!
        '
        'Label14
        '
        Me.Label14.Height = 0.1875!
        Me.Label14.HyperLink = Nothing
        Me.Label14.Left = 7.8125!
        Me.Label14.Name = "Label14"
        Me.Label14.Style = "text-align: center; vertical-align: top"
        Me.Label14.Text = ""
        Me.Label14.Top = 1.4375!
        Me.Label14.Width = 1.5625!
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label54, Me.Label55, Me.Label56, Me.Label57, Me.Line1, Me.Label38, Me.Label39, Me.Line})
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
        Me.Label34.Left = 7.104!
        Me.Label34.Name = "Label34"
        Me.Label34.Style = "text-align: right"
        Me.Label34.Text = "Label34"
        Me.Label34.Top = 0.125!
        Me.Label34.Width = 1.125!
        '
        'Label35
        '
        Me.Label35.Height = 0.1875!
        Me.Label35.HyperLink = Nothing
        Me.Label35.Left = 8.229!
        Me.Label35.Name = "Label35"
        Me.Label35.Style = ""
        Me.Label35.Text = "Label35"
        Me.Label35.Top = 0.125!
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
        Me.Label43.Text = ""
        Me.Label43.Top = 0.0625!
        Me.Label43.Width = 9.188!
        '
        'HistoryChartReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 10.104!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" &
                        "nt-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold;" &
                        " font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; fo" &
                        "nt-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.Spread2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spread3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label56, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label57, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub


    Public Property isFaultZone As Boolean
        Get
            Return Me.isFaultZoneReport
        End Get
        Set(value As Boolean)
            Me.isFaultZoneReport = value
        End Set
    End Property

    Public Property ImageSpread1 As Image
        Get
            Return Me.Spread1.Image
        End Get
        Set(value As Image)
            Me.Spread1.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Pixels are inches times dots per inch; for example, 1.875 by 2 inches at 96 dpi gives 180 by
    ''' 192. Spread1.Image must not be Nothing, because its resolution is read.
    ''' </summary>
    Public ReadOnly Property SizeSpread1 As Size
        Get
            Dim size As Size
            size = New Size(CInt(Me.Spread1.Width * Me.Spread1.Image.HorizontalResolution),
                            CInt(Me.Spread1.Height * Me.Spread1.Image.VerticalResolution))
            Return size
        End Get
    End Property
    ''' <summary>
    ''' The value goes straight into the layout units used in InitializeComponent, which are inches,
    ''' so only whole units can be set.
    ''' </summary>
    Public WriteOnly Property setSpread1Width As Integer
        Set(value As Integer)
            Spread1.Width = value
        End Set
    End Property

    Public WriteOnly Property setSpread1Height As Integer
        Set(value As Integer)
            Spread1.Height = value
        End Set
    End Property


    Public WriteOnly Property setSpread1YAxis As Integer
        Set(value As Integer)
            Spread1.Location = New PointF(Spread1.Location.X, value)
        End Set
    End Property

    Public WriteOnly Property setSpread1XAxis As Integer
        Set(value As Integer)
            Spread1.Location = New PointF(value, Spread1.Location.Y)
        End Set
    End Property

    Public Property ImageSpread2 As Image
        Get
            Return Me.Spread2.Image
        End Get
        Set(value As Image)
            Me.Spread2.Image = value
        End Set
    End Property

    Public ReadOnly Property SizeSpread2 As Size
        Get
            Dim size As Size
            size = New Size(CInt(Me.Spread2.Width * Me.Spread2.Image.HorizontalResolution),
                            CInt(Me.Spread2.Height * Me.Spread2.Image.VerticalResolution))
            Return size
        End Get
    End Property
    Public Sub reportinitialize()
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        ' The 1x1 bitmaps give both pictures a non-Nothing image, whose resolution the size
        ' properties and fit functions read.
        Me.ImageSpread1 = New Bitmap(1, 1)
        Me.ImageSpread2 = New Bitmap(1, 1)
    End Sub
    ''' <summary>
    ''' Returns the index of the last row that fits, not a count. With 50 rows of which the first 30
    ''' fit, rows 49 down to 30 are hidden, the check passes at index 29, and 29 is returned. If
    ''' even row 0 alone does not fit, the loop ends and 0 is returned, the same result as when
    ''' exactly one row fits.
    ''' </summary>
    Public Function getMaxPrintableRows(ByRef fp_spread As FarPoint.Win.Spread.FpSpread) As Integer
        Dim m_bitmap As Image = Spread2.Image
        Using m_drawingArea As Graphics = Graphics.FromImage(m_bitmap)
        ' Spread2.Image must be set first, for example by reportinitialize; Graphics.FromImage
        ' fails on Nothing. The target area is the picture's size in inches times its resolution.
        Dim m_rectangleArea As New Rectangle(0, 0, CInt(Spread2.Width * m_bitmap.HorizontalResolution), CInt(Spread2.Height * m_bitmap.VerticalResolution))
        Dim LastRow As Integer = fp_spread.ActiveSheet.RowCount - 1

        If LastRow < 0 Then
            Return 0
        End If

        Dim rowVisibleList As ArrayList = New ArrayList()
        Dim lastPrintableRows As Integer
        For index As Integer = LastRow To 0 Step -1
            ' Measured again after each hide, since hidden rows drop out of the print. At this
            ' point every row after index is hidden.
            Dim pageCount As Integer = fp_spread.GetOwnerPrintPageCount(m_drawingArea, m_rectangleArea, fp_spread.ActiveSheetIndex)

            If pageCount <= 1 Then
                lastPrintableRows = index
                Exit For
            End If

            ' Saves each row's prior visibility so that rows which were already hidden stay hidden
            ' after the restore.
            rowVisibleList.Add(fp_spread.ActiveSheet.Rows(index).Visible)
            fp_spread.ActiveSheet.Rows(index).Visible = False
        Next

        ' Entry k holds row LastRow - k, because the rows were recorded from the bottom up.
        For _index = 0 To rowVisibleList.Count - 1
            fp_spread.ActiveSheet.Rows(LastRow - _index).Visible = CBool(rowVisibleList(_index))
        Next


        Return lastPrintableRows
        End Using
    End Function
    ''' <summary>
    ''' Uses the same method as getMaxPrintableRows for columns, measured with the rows as they are
    ''' currently shown, and returns a column index in the same way.
    ''' </summary>
    Public Function getMaxPrintableColumns(ByRef fp_spread As FarPoint.Win.Spread.FpSpread) As Integer
        Dim m_bitmap As Image = Spread2.Image
        Using m_drawingArea As Graphics = Graphics.FromImage(m_bitmap)
        Dim m_rectangleArea As New Rectangle(0, 0, CInt(Spread2.Width * m_bitmap.HorizontalResolution), CInt(Spread2.Height * m_bitmap.VerticalResolution))
        Dim LastColumn As Integer = fp_spread.ActiveSheet.ColumnCount - 1

        If LastColumn < 0 Then
            Return 0
        End If

        Dim columnVisibleList As ArrayList = New ArrayList()
        Dim lastPrintableColumns As Integer
        For index As Integer = LastColumn To 0 Step -1
            Dim pageCount As Integer = fp_spread.GetOwnerPrintPageCount(m_drawingArea, m_rectangleArea, fp_spread.ActiveSheetIndex)

            If pageCount <= 1 Then
                lastPrintableColumns = index
                Exit For
            End If

            columnVisibleList.Add(fp_spread.ActiveSheet.Columns(index).Visible)
            fp_spread.ActiveSheet.Columns(index).Visible = False
        Next

        For _index = 0 To columnVisibleList.Count - 1
            fp_spread.ActiveSheet.Columns(LastColumn - _index).Visible = CBool(columnVisibleList(_index))
        Next


        Return lastPrintableColumns
        End Using
    End Function

    Public Sub setNumberofTest(ByVal num_test As String)
        ' A value of -1 blanks the label. CDbl throws on text that is not a number, and any other
        ' value is shown exactly as it was passed.
        If CDbl(num_test) = -1 Then
            Me.Label14.Text = ""
        Else
            Me.Label14.Text = MultiLang.Translate("Number of test:") & " " & num_test
        End If
    End Sub
    ''' <summary>
    ''' Moves 0.75 inch from the detail band to the footer (6.0 to 5.25 and 0.5 to 1.25), so the
    ''' page still totals 7.5 inches. Spread2 shrinks along with the detail band, and Spread3, which
    ''' starts 4 inches down, now ends at 5.25, the new bottom of the band.
    ''' </summary>
    Public Sub changeFaultZoneSize()
        If (Me.isFaultZone) Then
            Dim pageHe As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
            Dim det As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
            Dim pageFo As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing

            ' Looks sections up by the Name values set in InitializeComponent, so renaming a
            ' section breaks these lookups.
            pageHe = Me.Sections.Item("PageHeader")
            det = Me.Sections.Item("Detail")
            pageFo = Me.Sections.Item("PageFooter")

            det.Height = 5.25!
            pageFo.Height = 1.25!
            Me.Spread2.Height = 5.25!
            Me.Spread3.Height = 1.25!

        End If
    End Sub
    Private Sub PageHeader_Format(sender As Object, e As System.EventArgs) Handles PageHeader.Format

    End Sub

End Class

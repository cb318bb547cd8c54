' Lays out a landscape ActiveReports section report with three sections. The page header holds
' label pairs, the detail holds two side-by-side chart pictures plus legend and spread pictures
' and captions, and the footer holds more labels. Callers call reportinitialize first, to collapse
' whichever chart is not shown and install 1x1 placeholder bitmaps. After that they assign the
' images and may set ChartRatio to split the shared width between the two charts. The Size
' properties turn a picture's width and height into pixels using its image's resolution, so they
' need an image to be present.
Imports GrapeCity.ActiveReports.SectionReportModel

Public Class RICTestReport: Inherits belmemex.report.BaseReport

       Public Sub New()
           MyBase.New()
           InitializeComponent()
           ' Runs after InitializeComponent because the three section fields are Nothing until it
           ' creates them.
           ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
       End Sub

       Public Property ImageXY() As System.Drawing.Image
           Set(ByVal value As System.Drawing.Image)
               Me.Chart1.Image = value
           End Set
           Get
               Return Me.Chart1.Image
           End Get
       End Property
       Public Property ImagePolar() As System.Drawing.Image
           Set(ByVal value As System.Drawing.Image)
               Me.Chart2.Image = value
           End Set
           Get
               Return Me.Chart2.Image
           End Get
       End Property
       Public Property ChartRatio() As Single
           Set(ByVal value As Single)
               setChartRatio(value)
           End Set
           Get
               ' Returns 1 when either chart is hidden or has zero width, which also avoids a
               ' division by zero. With the designer widths the result is 3.8125 / 3.9385, about
               ' 0.968.
               If Not (Me.Chart1.Visible And Me.Chart2.Visible) Then Return 1
               If (Me.Chart1.Width = 0 Or Me.Chart2.Width = 0) Then Return 1
               Return (Me.Chart1.Width / Me.Chart2.Width)
           End Get
       End Property
       Public Property ImageLegend() As System.Drawing.Image
           Set(ByVal value As System.Drawing.Image)
               Me.Legend.Image = value
           End Set
           Get
               Return Me.Legend.Image
           End Get
       End Property
       Public Property ImageSpread() As System.Drawing.Image
           Set(ByVal value As System.Drawing.Image)
               Me.Spread.Image = value
           End Set
           Get
               Return Me.Spread.Image
           End Get
       End Property
       Public ReadOnly Property SizeXY() As System.Drawing.Size
           Get
               ' Multiplies the control size by the image's resolution. At 96 DPI, 3.8125 by 3.625
               ' gives 366 by 348. Chart1.Image must not be Nothing here, which the placeholder
               ' from reportinitialize ensures.
               Dim size As New System.Drawing.Size(CInt(Me.Chart1.Width * Chart1.Image.HorizontalResolution), CInt(Me.Chart1.Height * Chart1.Image.VerticalResolution))
               Return size
           End Get
       End Property
       Public ReadOnly Property SizePolar() As System.Drawing.Size
           Get
               Dim size As New System.Drawing.Size(CInt(Me.Chart2.Width * Chart2.Image.HorizontalResolution), CInt(Me.Chart2.Height * Chart2.Image.VerticalResolution))
               Return size
           End Get
       End Property
       Public ReadOnly Property SizeLegend() As System.Drawing.Size
           Get
               Dim size As New System.Drawing.Size(CInt(Me.Legend.Width * Me.Legend.Image.HorizontalResolution), CInt(Me.Legend.Height * Me.Legend.Image.VerticalResolution))
               Return size
           End Get
       End Property
       Public ReadOnly Property SizeSpread() As System.Drawing.Size
           Get
               Dim size As New System.Drawing.Size(CInt(Me.Spread.Width * Me.Spread.Image.HorizontalResolution), CInt(Me.Spread.Height * Me.Spread.Image.VerticalResolution))
               Return size
           End Get
       End Property

       ''' <summary>
       ''' Three layouts result: both charts at their designer widths, one chart stretched over the
       ''' combined width, or both charts hidden. The page is always forced to landscape.
       ''' </summary>
       Public Sub reportinitialize(ByVal showXY As Boolean, ByVal showPolar As Boolean)
           Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape

           If (showXY = False) Then
               If (showPolar = True) Then
                   ' Polar only: Chart2 moves to Chart1's left edge and takes both widths. With
                   ' the designer values it spans 3.8125 + 3.9385 = 7.751 from 0.
                   Me.Chart2.Left = Me.Chart1.Left
                   Me.Chart2.Width += Me.Chart1.Width
                   Me.Chart1.Width = 0
                   ' Chart2's caption pair follows it to the left edge. Chart1's caption pair
                   ' (Label44/45) is hidden because Chart1 is hidden.
                   Me.Label46.Left = Me.Chart2.Left
                   Me.Label47.Left = Me.Label46.Left + Me.Label46.Width
                   Me.Label44.Visible = False
                   Me.Label45.Visible = False
               Else
                   ' Neither chart requested. Chart1 is hidden just below for both inner branches,
                   ' so nothing is drawn in the chart area.
                   Me.Chart2.Visible = False
               End If
               Me.Chart1.Visible = False
           Else
               If (showPolar = False) Then
                   ' XY only: Chart1 absorbs Chart2's width. Chart2 is then zeroed and hidden,
                   ' along with its caption pair.
                   Me.Chart1.Width += Me.Chart2.Width
                   Me.Chart2.Width = 0
                   Me.Chart2.Visible = False
                   Me.Label46.Visible = False
                   Me.Label47.Visible = False
               End If
           End If

           ' Replaces any images already assigned, so images must be set after this call. The 1x1
           ' bitmaps keep the Size properties from reading a Nothing image.
           Me.Chart1.Image = New System.Drawing.Bitmap(1, 1)
           Me.Chart2.Image = New System.Drawing.Bitmap(1, 1)
           Me.Legend.Image = New System.Drawing.Bitmap(1, 1)
           Me.Spread.Image = New System.Drawing.Bitmap(1, 1)
       End Sub
       ''' <summary>
       ''' Keeps the sum of both widths fixed and splits it so that Chart1 / Chart2 equals ratio. A
       ''' ratio of exactly 1, or either chart hidden, leaves the widths unchanged.
       ''' </summary>
       Private Function setChartRatio(ByVal ratio As Single) As Single
           If (ratio = 1.0) Then
               Return Me.Chart2.Width
           End If
           If Not (Me.Chart1.Visible And Me.Chart2.Visible) Then Return Me.Chart2.Width
           Dim width As Single = Me.Chart1.Width + Me.Chart2.Width
           ' Example: total 7.751 and ratio 2 give width2 = 7.751 / 3 ≈ 2.584 and width1 ≈ 5.167.
           Dim width2 As Single = CSng(width / (ratio + 1.0))
           Dim width1 As Single = width2 * ratio
           Me.Chart1.Width = width1
           Me.Chart2.Width = width2
           ' Chart2 is placed to butt against Chart1's new right edge. Its caption labels are
           ' shifted to stay under it.
           Me.Chart2.Left = Me.Chart1.Left + width1
           Me.Label46.Left = Me.Chart2.Left
           Me.Label47.Left = Me.Label46.Left + Me.Label46.Width

           ' The ChartRatio setter discards this value.
           Return width2
       End Function

'NOTE: The following procedure is required by the ActiveReports Designer
'It can be modified using the ActiveReports Designer.
'Do not modify it using the code editor.
   Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
   Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
   Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
   ''' <summary>
   ''' The header labels are public so callers can fill their text directly. Each right-aligned
   ''' label is followed by a plain label beside it at the same Top.
   ''' </summary>
   Public Label32 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label33 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label34 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label35 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label36 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label37 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label38 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label39 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label40 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label41 As GrapeCity.ActiveReports.SectionReportModel.Label
   Private Line1 As GrapeCity.ActiveReports.SectionReportModel.Line
   Public Label48 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label49 As GrapeCity.ActiveReports.SectionReportModel.Label
   ''' <summary>
   ''' The four pictures are private and reached only through the Image and Size properties. The
   ''' layout code moves and resizes Chart1 and Chart2.
   ''' </summary>
   Private Chart1 As GrapeCity.ActiveReports.SectionReportModel.Picture
   Private Chart2 As GrapeCity.ActiveReports.SectionReportModel.Picture
   Private Legend As GrapeCity.ActiveReports.SectionReportModel.Picture
   Private Spread As GrapeCity.ActiveReports.SectionReportModel.Picture
   Public Label1 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label2 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label4 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label5 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label7 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label8 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label10 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label11 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label13 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label14 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label16 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label17 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label19 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label20 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label22 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label23 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label25 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label26 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label28 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label29 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label44 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label45 As GrapeCity.ActiveReports.SectionReportModel.Label
   ''' <summary>
   ''' Label46/47 caption Chart2 and are moved or hidden along with it. Label44/45 do the same for
   ''' Chart1.
   ''' </summary>
   Public Label46 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label47 As GrapeCity.ActiveReports.SectionReportModel.Label

   Private Line2 As GrapeCity.ActiveReports.SectionReportModel.Line

   ''' <summary>
   ''' Footer labels sit beside each other under Line2. Label43 is taller than the rest.
   ''' </summary>
   Public Label42 As GrapeCity.ActiveReports.SectionReportModel.Label
   Public Label43 As GrapeCity.ActiveReports.SectionReportModel.Label
   Private Sub InitializeComponent()
       Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RICTestReport))
       Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
       Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
       Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
       Me.Label32 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label33 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label34 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label35 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label36 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label37 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label38 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label39 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label40 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label41 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Line1 = New GrapeCity.ActiveReports.SectionReportModel.Line()
       Me.Label48 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label49 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Chart1 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
       Me.Chart2 = New GrapeCity.ActiveReports.SectionReportModel.Picture()
       Me.Legend = New GrapeCity.ActiveReports.SectionReportModel.Picture()
       Me.Spread = New GrapeCity.ActiveReports.SectionReportModel.Picture()
       Me.Label1 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label2 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label4 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label5 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label7 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label8 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label10 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label11 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label13 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label14 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label16 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label17 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label19 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label20 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label22 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label23 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label25 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label26 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label28 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label29 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label44 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label45 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label46 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label47 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Line2 = New GrapeCity.ActiveReports.SectionReportModel.Line()
       Me.Label42 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       Me.Label43 = New GrapeCity.ActiveReports.SectionReportModel.Label()
       CType(Me.Label32, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label33, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label34, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label35, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label36, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label37, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label38, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label39, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label40, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label41, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label48, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label49, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Legend, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Spread, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label10, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label11, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label13, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label14, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label16, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label17, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label19, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label20, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label22, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label23, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label25, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label26, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label28, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label29, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label44, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label45, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label46, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label47, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label42, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me.Label43, System.ComponentModel.ISupportInitialize).BeginInit()
       CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
       '
       'Detail
       '
       Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Chart1, Me.Chart2, Me.Legend, Me.Spread, Me.Label1, Me.Label2, Me.Label4, Me.Label5, Me.Label7, Me.Label8, Me.Label10, Me.Label11, Me.Label13, Me.Label14, Me.Label16, Me.Label17, Me.Label19, Me.Label20, Me.Label22, Me.Label23, Me.Label25, Me.Label26, Me.Label28, Me.Label29, Me.Label44, Me.Label45, Me.Label46, Me.Label47})
       Me.Detail.Height = 6.0!
       Me.Detail.Name = "Detail"
       '
       'PageHeader
       '
       Me.PageHeader.CanShrink = True
       Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Label32, Me.Label33, Me.Label34, Me.Label35, Me.Label36, Me.Label37, Me.Label38, Me.Label39, Me.Label40, Me.Label41, Me.Line1, Me.Label48, Me.Label49})
       Me.PageHeader.Height = 1.0!
       Me.PageHeader.Name = "PageHeader"
       '
       'PageFooter
       '
       Me.PageFooter.CanShrink = True
       Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.Line2, Me.Label42, Me.Label43})
       Me.PageFooter.Height = 0.5!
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
       'Label36
       '
       Me.Label36.Height = 0.1875!
       Me.Label36.HyperLink = Nothing
       Me.Label36.Left = 7.125!
       Me.Label36.Name = "Label36"
       Me.Label36.Style = "text-align: right"
       Me.Label36.Text = "Label36"
       Me.Label36.Top = 0.125!
       Me.Label36.Width = 1.125!
       '
       'Label37
       '
       Me.Label37.Height = 0.1875!
       Me.Label37.HyperLink = Nothing
       Me.Label37.Left = 8.25!
       Me.Label37.Name = "Label37"
       Me.Label37.Style = ""
       Me.Label37.Text = "Label37"
       Me.Label37.Top = 0.125!
       Me.Label37.Width = 1.5!
       '
       'Label38
       '
       Me.Label38.Height = 0.1875!
       Me.Label38.HyperLink = Nothing
       Me.Label38.Left = 0.0!
       Me.Label38.Name = "Label38"
       Me.Label38.Style = "text-align: right"
       Me.Label38.Text = "Label38"
       Me.Label38.Top = 0.3125!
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
       Me.Label39.Top = 0.3125!
       Me.Label39.Width = 1.875!
       '
       'Label40
       '
       Me.Label40.Height = 0.1875!
       Me.Label40.HyperLink = Nothing
       Me.Label40.Left = 0.0!
       Me.Label40.Name = "Label40"
       Me.Label40.Style = "text-align: right"
       Me.Label40.Text = "Label40"
       Me.Label40.Top = 0.125!
       Me.Label40.Width = 1.125!
       '
       'Label41
       '
       Me.Label41.Height = 0.1875!
       Me.Label41.HyperLink = Nothing
       Me.Label41.Left = 1.125!
       Me.Label41.Name = "Label41"
       Me.Label41.Style = ""
       Me.Label41.Text = "Label41"
       Me.Label41.Top = 0.125!
       Me.Label41.Width = 8.875!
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
       'Label48
       '
       Me.Label48.Height = 0.1875!
       Me.Label48.HyperLink = Nothing
       Me.Label48.Left = 0.0!
       Me.Label48.Name = "Label48"
       Me.Label48.Style = "text-align: right"
       Me.Label48.Text = "Label48"
       Me.Label48.Top = 0.6875!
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
       Me.Label49.Top = 0.6875!
       Me.Label49.Width = 6.0!
       '
       'Chart1
       '
       Me.Chart1.Height = 3.625!
       Me.Chart1.ImageData = Nothing
       Me.Chart1.Left = 0.0!
       Me.Chart1.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
       Me.Chart1.Name = "Chart1"
       Me.Chart1.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
       Me.Chart1.Top = 1.75!
       Me.Chart1.Width = 3.8125!
       '
       'Chart2
       '
       Me.Chart2.Height = 3.626!
       Me.Chart2.ImageData = Nothing
       Me.Chart2.Left = 3.8125!
       Me.Chart2.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
       Me.Chart2.Name = "Chart2"
       Me.Chart2.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
       Me.Chart2.Top = 1.75!
       Me.Chart2.Width = 3.9385!
       '
       'Legend
       '
       Me.Legend.Height = 1.4375!
       Me.Legend.ImageData = Nothing
       Me.Legend.Left = 7.1875!
       Me.Legend.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
       Me.Legend.Name = "Legend"
       Me.Legend.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
       Me.Legend.Top = 0.0!
       Me.Legend.Width = 2.5625!
       '
       'Spread
       '
       Me.Spread.Height = 4.25!
       Me.Spread.ImageData = Nothing
       Me.Spread.Left = 7.75!
       Me.Spread.LineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
       Me.Spread.Name = "Spread"
       Me.Spread.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
       Me.Spread.Top = 1.75!
       Me.Spread.Width = 2.0!
       '
       'Label1
       '
       Me.Label1.Height = 0.1875!
       Me.Label1.HyperLink = Nothing
       Me.Label1.Left = 0.0!
       Me.Label1.Name = "Label1"
       Me.Label1.Style = "text-align: right"
       Me.Label1.Text = "Label1"
       Me.Label1.Top = 0.4375!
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
       Me.Label2.Top = 0.4375!
       Me.Label2.Width = 1.125!
       '
       'Label4
       '
       Me.Label4.Height = 0.1875!
       Me.Label4.HyperLink = Nothing
       Me.Label4.Left = 0.0!
       Me.Label4.Name = "Label4"
       Me.Label4.Style = "text-align: right"
       Me.Label4.Text = "Label4"
       Me.Label4.Top = 0.625!
       Me.Label4.Width = 1.375!
       '
       'Label5
       '
       Me.Label5.Height = 0.1770833!
       Me.Label5.HyperLink = Nothing
       Me.Label5.Left = 1.375!
       Me.Label5.Name = "Label5"
       Me.Label5.Style = ""
       Me.Label5.Text = "Label5"
       Me.Label5.Top = 0.625!
       Me.Label5.Width = 1.125!
       '
       'Label7
       '
       Me.Label7.Height = 0.1875!
       Me.Label7.HyperLink = Nothing
       Me.Label7.Left = 0.0!
       Me.Label7.Name = "Label7"
       Me.Label7.Style = "text-align: right"
       Me.Label7.Text = "Label7"
       Me.Label7.Top = 0.8125!
       Me.Label7.Width = 1.375!
       '
       'Label8
       '
       Me.Label8.Height = 0.1770834!
       Me.Label8.HyperLink = Nothing
       Me.Label8.Left = 1.375!
       Me.Label8.Name = "Label8"
       Me.Label8.Style = ""
       Me.Label8.Text = "Label8"
       Me.Label8.Top = 0.8125!
       Me.Label8.Width = 1.125!
       '
       'Label10
       '
       Me.Label10.Height = 0.1875!
       Me.Label10.HyperLink = Nothing
       Me.Label10.Left = 2.5!
       Me.Label10.Name = "Label10"
       Me.Label10.Style = "text-align: right"
       Me.Label10.Text = "Label10"
       Me.Label10.Top = 0.4375!
       Me.Label10.Width = 0.625!
       '
       'Label11
       '
       Me.Label11.Height = 0.1875!
       Me.Label11.HyperLink = Nothing
       Me.Label11.Left = 3.125!
       Me.Label11.Name = "Label11"
       Me.Label11.Style = ""
       Me.Label11.Text = "Label11"
       Me.Label11.Top = 0.4375!
       Me.Label11.Width = 1.0!
       '
       'Label13
       '
       Me.Label13.Height = 0.1875!
       Me.Label13.HyperLink = Nothing
       Me.Label13.Left = 2.5!
       Me.Label13.Name = "Label13"
       Me.Label13.Style = "text-align: right"
       Me.Label13.Text = "Label13"
       Me.Label13.Top = 0.625!
       Me.Label13.Width = 0.625!
       '
       'Label14
       '
       Me.Label14.Height = 0.1875!
       Me.Label14.HyperLink = Nothing
       Me.Label14.Left = 3.125!
       Me.Label14.Name = "Label14"
       Me.Label14.Style = ""
       Me.Label14.Text = "Label14"
       Me.Label14.Top = 0.625!
       Me.Label14.Width = 1.0!
       '
       'Label16
       '
       Me.Label16.Height = 0.1875!
       Me.Label16.HyperLink = Nothing
       Me.Label16.Left = 2.5!
       Me.Label16.Name = "Label16"
       Me.Label16.Style = "text-align: right"
       Me.Label16.Text = "Label16"
       Me.Label16.Top = 0.8125!
       Me.Label16.Width = 0.625!
       '
       'Label17
       '
       Me.Label17.Height = 0.1875!
       Me.Label17.HyperLink = Nothing
       Me.Label17.Left = 3.125!
       Me.Label17.Name = "Label17"
       Me.Label17.Style = ""
       Me.Label17.Text = "Label17"
       Me.Label17.Top = 0.8125!
       Me.Label17.Width = 1.0!
       '
       'Label19
       '
       Me.Label19.Height = 0.1875!
       Me.Label19.HyperLink = Nothing
       Me.Label19.Left = 4.125!
       Me.Label19.Name = "Label19"
       Me.Label19.Style = "text-align: right"
       Me.Label19.Text = "Label19"
       Me.Label19.Top = 0.4375!
       Me.Label19.Width = 1.9375!
       '
       'Label20
       '
       Me.Label20.Height = 0.1875!
       Me.Label20.HyperLink = Nothing
       Me.Label20.Left = 6.0625!
       Me.Label20.Name = "Label20"
       Me.Label20.Style = ""
       Me.Label20.Text = "Label20"
       Me.Label20.Top = 0.4375!
       Me.Label20.Width = 1.125!
       '
       'Label22
       '
       Me.Label22.Height = 0.1875!
       Me.Label22.HyperLink = Nothing
       Me.Label22.Left = 4.125!
       Me.Label22.Name = "Label22"
       Me.Label22.Style = "text-align: right"
       Me.Label22.Text = "Label22"
       Me.Label22.Top = 0.625!
       Me.Label22.Width = 1.9375!
       '
       'Label23
       '
       Me.Label23.Height = 0.1875!
       Me.Label23.HyperLink = Nothing
       Me.Label23.Left = 6.0625!
       Me.Label23.Name = "Label23"
       Me.Label23.Style = ""
       Me.Label23.Text = "Label23"
       Me.Label23.Top = 0.625!
       Me.Label23.Width = 1.125!
       '
       'Label25
       '
       Me.Label25.Height = 0.1875!
       Me.Label25.HyperLink = Nothing
       Me.Label25.Left = 4.125!
       Me.Label25.Name = "Label25"
       Me.Label25.Style = "text-align: right"
       Me.Label25.Text = "Label25"
       Me.Label25.Top = 0.8125!
       Me.Label25.Width = 1.9375!
       '
       'Label26
       '
       Me.Label26.Height = 0.1875!
       Me.Label26.HyperLink = Nothing
       Me.Label26.Left = 6.0625!
       Me.Label26.Name = "Label26"
       Me.Label26.Style = ""
       Me.Label26.Text = "Label26"
       Me.Label26.Top = 0.8125!
       Me.Label26.Width = 1.125!
       '
       'Label28
       '
       Me.Label28.Height = 0.1875!
       Me.Label28.HyperLink = Nothing
       Me.Label28.Left = 7.1875!
       Me.Label28.Name = "Label28"
       Me.Label28.Style = "text-align: right"
       Me.Label28.Text = "Label28"
       Me.Label28.Top = 1.4375!
       Me.Label28.Width = 1.375!
       '
       'Label29
       '
       Me.Label29.Height = 0.1875!
       Me.Label29.HyperLink = Nothing
       Me.Label29.Left = 8.625!
       Me.Label29.Name = "Label29"
       Me.Label29.Style = "text-align: center"
       Me.Label29.Text = "Label29"
       Me.Label29.Top = 1.4375!
       Me.Label29.Width = 1.125!
       '
       'Label44
       '
       Me.Label44.Height = 0.1875!
       Me.Label44.HyperLink = Nothing
       Me.Label44.Left = 0.0!
       Me.Label44.Name = "Label44"
       Me.Label44.Style = "text-align: right"
       Me.Label44.Text = "Label44"
       Me.Label44.Top = 5.375!
       Me.Label44.Width = 1.0!
       '
       'Label45
       '
       Me.Label45.Height = 0.1875!
       Me.Label45.HyperLink = Nothing
       Me.Label45.Left = 1.0!
       Me.Label45.Name = "Label45"
       Me.Label45.Style = ""
       Me.Label45.Text = "Label45"
       Me.Label45.Top = 5.375!
       Me.Label45.Width = 2.5625!
       '
       'Label46
       '
       Me.Label46.Height = 0.1875!
       Me.Label46.HyperLink = Nothing
       Me.Label46.Left = 3.8125!
       Me.Label46.Name = "Label46"
       Me.Label46.Style = "text-align: right"
       Me.Label46.Text = "Label46"
       Me.Label46.Top = 5.375!
       Me.Label46.Width = 1.0!
       '
       'Label47
       '
       Me.Label47.Height = 0.1875!
       Me.Label47.HyperLink = Nothing
       Me.Label47.Left = 4.8125!
       Me.Label47.Name = "Label47"
       Me.Label47.Style = ""
       Me.Label47.Text = "Label47"
       Me.Label47.Top = 5.375!
       Me.Label47.Width = 2.625!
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
       'RICTestReport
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
       Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font" & _
                   "-size: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
       Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold;" & _
                   " font-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
       Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font" & _
                   "-size: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
       CType(Me.Label32, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label33, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label34, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label35, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label36, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label37, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label38, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label39, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label40, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label41, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label48, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label49, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Legend, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Spread, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label10, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label11, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label13, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label14, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label16, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label17, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label19, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label20, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label22, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label23, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label25, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label26, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label28, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label29, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label44, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label45, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label46, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label47, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label42, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me.Label43, System.ComponentModel.ISupportInitialize).EndInit()
       CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

   End Sub

End Class

' Report page holding one chart picture and two spreadsheet pictures, each exposed as a swappable
' image. Calling reportinitialize switches the page to landscape and puts 1x1 placeholder bitmaps
' into all three picture controls. The Size properties read the current image's resolution, so
' each needs a non-Nothing image in its control first.
Partial Public Class InrushTestReport
	Inherits belmemex.report.BaseReport

	Public Sub New()
		InitializeComponent()
		' Runs after InitializeComponent because translation needs the section controls to exist.
		ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
	End Sub

#Region "Image Properties"
	Public Property ImageXY() As Image
		Get
			Return Chart1.Image
		End Get
		Set
			Chart1.Image = Value
		End Set
	End Property

    Public Property ImageSpread1() As Image
        Get
            Return Spread.Image
        End Get
        Set
            Spread.Image = Value
        End Set
    End Property

    Public Property ImageSpread2() As Image
		Get
			Return Spread2.Image
		End Get
		Set
			Spread2.Image = Value
		End Set
	End Property

	Public ReadOnly Property ImageRatio() As Single
		Get
            ' Width over height; a zero height gives Infinity, not an error.
            Return Chart1.Width / Chart1.Height
        End Get
	End Property


	Public ReadOnly Property SizeXY() As System.Drawing.Size
		Get
            ' Control size times image dpi gives pixels, for example 9 wide at 96 dpi gives 864.
            Return New System.Drawing.Size(CInt(Chart1.Width * Chart1.Image.HorizontalResolution), CInt(Chart1.Height * Chart1.Image.VerticalResolution))
		End Get
	End Property

    Public ReadOnly Property SizeSpread1() As System.Drawing.Size
        Get
            Return New System.Drawing.Size(CInt(Spread.Width * Spread.Image.HorizontalResolution), CInt(Spread.Height * Spread.Image.VerticalResolution))
        End Get
    End Property


    Public ReadOnly Property SizeSpread2() As System.Drawing.Size
		Get
            Return New System.Drawing.Size(CInt(Spread2.Width * Spread2.Image.HorizontalResolution), CInt(Spread2.Height * Spread2.Image.VerticalResolution))
        End Get
	End Property
#End Region

	Public Sub reportinitialize()

		Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape

		' Placeholders give the Size properties a resolution to read before real images arrive.
		Chart1.Image = New Bitmap(1, 1)
        ImageSpread1 = New Bitmap(1, 1)
        ImageSpread2 = New Bitmap(1, 1)

	End Sub
End Class

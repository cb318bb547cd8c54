' Shows caller-supplied pictures in two image controls, Chart1 and Spread. The size properties
' turn each control's layout size into pixels using the current image's resolution, so an image
' must be set first, as reportinitialize does.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports System.Drawing

Public Class BarToBarReport
	Inherits belmemex.report.BaseReport

	Public Sub New()
		MyBase.New()
		'
		' Für die Windows Form-Designerunterstützung ist der folgende Aufruf erforderlich.
		'
		InitializeComponent()
		' Must follow InitializeComponent, which creates the section controls being translated.
		ReportTranslator.TranslateReportControls(Me.PageHeader, Me.Detail, Me.PageFooter)
	End Sub

	''' <summary>
	''' Gets or sets the Image to be displayed in this report.
	''' </summary>
	Public Property ImageXY() As System.Drawing.Image
		Get
			Return Me.Chart1.Image
		End Get
		Set(ByVal Value As System.Drawing.Image)
			Me.Chart1.Image = Value
		End Set
	End Property
	Public Property ImageSpread() As System.Drawing.Image
		Get
			Return Me.Spread.Image
		End Get
		Set(ByVal Value As System.Drawing.Image)
			Me.Spread.Image = Value
		End Set
	End Property

	Public ReadOnly Property SizeXY() As Size
		Get
			' Example: a control 2 wide and 1.5 high holding a 96 dpi image gives 192 by 144.
			Return New Size(Me.Chart1.Width * Me.Chart1.Image.HorizontalResolution, Me.Chart1.Height * Me.Chart1.Image.VerticalResolution)
		End Get
	End Property
	Public ReadOnly Property SizeSpread() As Size
		Get
			Return New Size(Me.Spread.Width * Me.Spread.Image.HorizontalResolution, Me.Spread.Height * Me.Spread.Image.VerticalResolution)
		End Get
	End Property

	Public ReadOnly Property ImageRatio() As Single
		Get
			' Uses the control's box, not the image; a 4 by 2 control gives 2.
			Return Me.Chart1.Width / Me.Chart1.Height
		End Get
	End Property

	' 初期化処理
	Public Sub reportinitialize()
		Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape

	    ' One-pixel placeholders let the size properties read a resolution before real images
	    ' arrive.
	    Me.Chart1.Image = New Bitmap(1, 1)
	    Me.Spread.Image = New Bitmap(1, 1)
	End Sub

End Class

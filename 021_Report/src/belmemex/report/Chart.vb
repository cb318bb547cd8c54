' Wraps either a C1Chart control or a fixed image, so callers can get a picture of a chart either
' way. GetImage renders the chart when cy is set and otherwise returns the stored image; ChartID
' reads and writes the base type's ObjectID.
Option Strict Off
Option Explicit On

Namespace belmemex.report
Partial Public Class Chart
	Inherits BelmemexRefType
	
	Protected myPictureImage As System.Drawing.Image
	Protected mychart As C1.Win.C1Chart.C1Chart
	
	Public Const export_type As String = "chart"
	
	Public Sub New()
		MyBase.New()
		' Starts with an empty chart, so GetImage renders that chart rather than PictureImage.
		cy = New C1.Win.C1Chart.C1Chart
	End Sub
	
	Public Sub New(ByVal newch As C1.Win.C1Chart.C1Chart)
		MyBase.New()
		cy = newch
		' The name is copied once; renaming the chart later does not change Name.
		_name = newch.Name
	End Sub
	
	''' <summary>
	''' Leaves cy as Nothing, so both GetImage overloads return the given image.
	''' </summary>
	Public Sub New(ByVal newch As System.Drawing.Image)
		PictureImage = newch
	End Sub
	
	Public Property PictureImage() As System.Drawing.Image
		Get
			Return myPictureImage
		End Get
		Set(ByVal Value As System.Drawing.Image)
			myPictureImage = Value
		End Set
	End Property
	
	Public Property cy() As C1.Win.C1Chart.C1Chart
		Get
			Return mychart
		End Get
		Set(ByVal Value As C1.Win.C1Chart.C1Chart)
			mychart = Value
		End Set
	End Property
	
	Private _name As String = String.Empty
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(ByVal Value As String)
			_name = Value
		End Set
	End Property
	
	Public Property ChartID() As String
		Get
			Return ObjectID
		End Get
		Set(ByVal Value As String)
			ObjectID = Value
		End Set
	End Property
	
	''' <summary>
	''' With a chart present, the image is rendered at sz; a stored picture is returned unchanged
	''' and sz is ignored.
	''' </summary>
	Public Function GetImage(sz as System.Drawing.Size) As System.Drawing.Image
		If cy IsNot Nothing Then
			Return cy.GetImage(sz)
		Else
			Return myPictureImage
		End If
	End Function
	
	Public Function GetImage() As System.Drawing.Image
		If cy IsNot Nothing Then
			Return cy.GetImage()
		Else
			Return myPictureImage
		End If
	End Function
End Class
End Namespace

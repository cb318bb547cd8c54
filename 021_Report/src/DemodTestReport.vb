' Wraps an ActiveReports report whose chart and three spread pictures are filled with images from
' outside through the Image properties. The Size properties turn each control's layout size into
' pixels using its current image's resolution, and ImageRatio gives the chart's aspect ratio. Run
' reportinitialize first: the Size getters read Image resolution and need an image to be present.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports System.Drawing

Partial Public Class DemodTestReport

#Region "Properties"

    Public Property ImageXY() As Image
        Get
            Return Me.Chart1.Image
        End Get
        Set(value As Image)
            Me.Chart1.Image = value
        End Set
    End Property

    Public Property ImageSpread1() As Image
        Get
            Return Me.Spread.Image
        End Get
        Set(value As Image)
            Me.Spread.Image = value
        End Set
    End Property

    Public Property ImageSpread2() As Image
        Get
            Return Me.Spread2.Image
        End Get
        Set(value As Image)
            Me.Spread2.Image = value
        End Set
    End Property

    Public Property ImageSpreadAlarm() As Image
        Get
            Return Me.spAlarm.Image
        End Get
        Set(value As Image)
            Me.spAlarm.Image = value
        End Set
    End Property


    ''' <summary>
    ''' Width divided by height in the report's layout units, so a 6 by 3 chart gives 2.
    ''' </summary>
    Public ReadOnly Property ImageRatio() As Single
        Get
            Return Me.Chart1.Width / Me.Chart1.Height
        End Get
    End Property

    Public ReadOnly Property SizeXY() As Size
        Get
            ' Control size times image DPI gives pixels, converted to Integer by Size; for
            ' example, 4 wide at 96 DPI gives 384.
            Return New Size(Me.Chart1.Width * Me.Chart1.Image.HorizontalResolution, Me.Chart1.Height * Me.Chart1.Image.VerticalResolution)
        End Get
    End Property

    Public ReadOnly Property SizeSpread1() As Size
        Get
            Return New Size(Me.Spread.Width * Me.Spread.Image.HorizontalResolution, Me.Spread.Height * Me.Spread.Image.VerticalResolution)
        End Get
    End Property

    Public ReadOnly Property SizeSpread2() As Size
        Get
            Return New Size(Me.Spread2.Width * Me.Spread2.Image.HorizontalResolution, Me.Spread2.Height * Me.Spread2.Image.VerticalResolution)
        End Get
    End Property

    Public ReadOnly Property SizeSpreadAlarm() As Size
        Get
            Return New Size(Me.spAlarm.Width * Me.spAlarm.Image.HorizontalResolution, Me.spAlarm.Height * Me.spAlarm.Image.VerticalResolution)
        End Get
    End Property

#End Region

#Region "Methods"


    ''' <summary>
    ''' Puts a 1x1 placeholder in every picture so the Size properties have a resolution to read
    ''' before real images arrive.
    ''' </summary>
    Public Sub reportinitialize()
        Me.PageSettings.Orientation = Section.PageOrientation.Landscape
        Me.Chart1.Image = New Bitmap(1, 1)
        Me.ImageSpread1 = New Bitmap(1, 1)
        Me.ImageSpread2 = New Bitmap(1, 1)
        Me.ImageSpreadAlarm = New Bitmap(1, 1)
    End Sub


#End Region

End Class

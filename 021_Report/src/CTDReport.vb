' Exposes the report's chart, legend and two spread picture controls so callers can swap their
' images, read pixel sizes and get the chart's aspect ratio. reportinitialize switches the page to
' landscape and gives each control a 1x1 placeholder bitmap, so the size properties, which read
' the image's resolution, find an image to read.
Partial Public Class CTDReport
    Public Property ImageXY As Image
        Get
            Return Chart1.Image
        End Get
        Set(value As Image)
            Chart1.Image = value
        End Set
    End Property
    Public Property ImageLegend As Image
        Get
            Return Legend.Image
        End Get
        Set(value As Image)
            Legend.Image = value
        End Set
    End Property
    Public Property ImageSpread1 As Image
        Get
            Return Spread.Image
        End Get
        Set(value As Image)
            Spread.Image = value
        End Set
    End Property
    Public Property ImageSpread2 As Image
        Get
            Return Spread2.Image
        End Get
        Set(value As Image)
            Spread2.Image = value
        End Set
    End Property
    Public ReadOnly Property SizeXY As Size
        Get
            ' Control width and height times the image's horizontal and vertical dots per inch
            ' give a pixel size, e.g. a 2 by 1.5 control with a 96-dpi image gives 192 by 144.
            Dim Size As New Size(CInt(Chart1.Width * Chart1.Image.HorizontalResolution), CInt(Chart1.Height * Chart1.Image.VerticalResolution))
            Return Size
        End Get
    End Property
    Public ReadOnly Property SizeSpread1 As Size
        Get
            Dim Size As New Size(CInt(Spread.Width * Spread.Image.HorizontalResolution), CInt(Spread.Height * Spread.Image.VerticalResolution))
            Return Size
        End Get
    End Property
    Public ReadOnly Property SizeSpread2 As Size
        Get
            Dim Size As New Size(CInt(Spread2.Width * Spread2.Image.HorizontalResolution), CInt(Spread2.Height * Spread2.Image.VerticalResolution))
            Return Size
        End Get
    End Property
    Public ReadOnly Property SizeLegend As Size
        Get
            Dim Size As New Size(CInt(Legend.Width * Legend.Image.HorizontalResolution), CInt(Legend.Height * Legend.Image.VerticalResolution))
            Return Size
        End Get
    End Property
    Public ReadOnly Property ImageRatio As Single
        Get
            ' Width over height, e.g. 8 by 4 gives 2.0.
            Return CSng(Chart1.Width / Chart1.Height)
        End Get
    End Property

    Public Sub reportinitialize()
        PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        ' A 1x1 bitmap rather than no image, so the size properties have a resolution to read.
        Chart1.Image = New Bitmap(1, 1)
        Legend.Image = New Bitmap(1, 1)
        ' Goes through the image properties, which set Spread and Spread2 directly.
        Me.ImageSpread1 = New Bitmap(1, 1)
        Me.ImageSpread2 = New Bitmap(1, 1)
    End Sub

End Class

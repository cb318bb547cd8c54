' Lays out a landscape report page with a chart image, a spread image and an optional test-count
' label. Call reportinitialize before reading SizeXY or SizeSpread, because both read the current
' image's resolution.
Imports belmemex.util

Partial Public Class HistoryGraphReport

    Public Property ImageXY() As System.Drawing.Image
        Get
            Return Chart1.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Chart1.Image = Value
        End Set
    End Property
    Public Property ImageSpread() As System.Drawing.Image
        Get
            Return Spread.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Spread.Image = Value
        End Set
    End Property
    Public ReadOnly Property SizeXY() As Size
        Get
            ' Control size times image DPI gives pixels, e.g. a width of 5 at 96 DPI gives 480.
            Return New Size(CInt(Chart1.Width * Chart1.Image.HorizontalResolution), CInt(Chart1.Height * Chart1.Image.VerticalResolution))
        End Get
    End Property
    Public ReadOnly Property SizeSpread() As Size
        Get
            Return New Size(CInt(Spread.Width * Spread.Image.HorizontalResolution), CInt(Spread.Height * Spread.Image.VerticalResolution))
        End Get
    End Property
    Public ReadOnly Property ImageRatio() As Single
        Get
            ' Width over height of the chart control, e.g. 8 by 4 gives 2.
            Return Me.Chart1.Width / Me.Chart1.Height
        End Get
    End Property


    Public Sub reportinitialize()
        PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        ' 1x1 placeholder bitmaps give the size properties a resolution before the real images are
        ' assigned.
        Me.Chart1.Image = New Bitmap(1, 1)
        Me.Spread.Image = New Bitmap(1, 1)
    End Sub
    Public Sub setNumberofTest(ByVal NumTest As String)
        ' Passing -1 blanks the label, and text that is not a number makes CDbl throw.
        If CDbl(NumTest) = -1 Then
            Me.Label14.Text = ""
        Else
            Me.Label14.Text = MultiLang.Translate("Number of test:") + " " + NumTest
        End If
    End Sub
End Class

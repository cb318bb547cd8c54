' Holds the text and integer colour shown for a reading's alert or alarm state; CheckValues and
' the lead checks create one and attach it to a TestResult.
Namespace belmemex.mce
Public Class AlarmDisplay
    Private _displayValue As String
    ''' <summary>
    ''' An ARGB integer, as produced by Color.ToArgb in the lead checks.
    ''' </summary>
    Private _displayColor As Integer
    Public Sub New()

    End Sub

    Public Sub New(displayValue As String, displayColor As Integer)
        _displayValue = displayValue
        _displayColor = displayColor
    End Sub

    Public Property DisplayValue() As String
        Get
            Return Me._displayValue
        End Get
        Set(ByVal value As String)
            Me._displayValue = value
        End Set
    End Property
    Public Property DisplayColor() As Integer
        Get
            Return Me._displayColor
        End Get
        Set(ByVal value As Integer)
            Me._displayColor = value
        End Set
    End Property
End Class
End Namespace

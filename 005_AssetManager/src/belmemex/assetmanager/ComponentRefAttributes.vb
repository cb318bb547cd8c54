' Holds a caption and a component name as strings plus an untyped ref value, each read and written
' through a plain property that stores and returns the value without checks.
Namespace belmemex.assetmanager
Public Class ComponentRefAttributes
    Private _captionVal As String
    Private _componentNameVal As String
    Private _refVal

    Public Property caption() As String
        Get
            Return _captionVal
        End Get
        Set(ByVal value As String)
            _captionVal = value
        End Set
    End Property

    Public Property componentName() As String
        Get
            Return _componentNameVal
        End Get
        Set(ByVal value As String)
            _componentNameVal = value
        End Set
    End Property

    ''' <summary>
    ''' ref has no declared type, so it holds any Object and hands back exactly what was last set.
    ''' </summary>
    Public Property ref
        Get
            Return _refVal
        End Get
        Set(ByVal value)
            _refVal = value
        End Set
    End Property
End Class
End Namespace

''' <summary>
''' Holds a method name, a component name and a test flag, the same three values as
''' ToolBarAttributes but without caption, image, order or requirement data. Each property only
''' stores and returns its backing field.
''' </summary>
Public Class ToolBarTagData
    Private MethodVal As String
    Private ComponentNameVal As String
    Private IsTestVal As Boolean

    Public Property IsTest() As Boolean
        Get
            Return IsTestVal
        End Get
        Set(ByVal value As Boolean)
            IsTestVal = value
        End Set
    End Property

    Public Property ComponentName() As String
        Get
            Return ComponentNameVal
        End Get
        Set(ByVal value As String)
            ComponentNameVal = value
        End Set
    End Property


    Public Property Method() As String
        Get
            Return MethodVal
        End Get
        Set(ByVal value As String)
            MethodVal = value
        End Set
    End Property
End Class

' Holds ten text attributes that describe a UI component, from its caption and class name to its
' image, ordering and enable settings, behind plain read/write properties. Each property reads and
' writes only its own backing field, so there is no validation, conversion or shared state between
' them.
Namespace belmemex.ui
Public Class ComponentAttributes
    ''' <summary>
    ''' Every backing field starts as Nothing and stays so until its property is set, and nothing
    ''' here fills them, so readers must handle Nothing.
    ''' </summary>
    Private ServiceLocationVal As String
    Private CaptionVal As String
    Private ClassNameVal As String
    Private InterfaceLocationVal As String
    Private ImageListVal As String
    Private ImageToLoadVal As String
    ''' <summary>
    ''' ImageIndex, Order and Enabled are kept as strings too, so a caller that needs a number or a
    ''' Boolean must parse the text itself, for example turning an Order of "3" into 3.
    ''' </summary>
    Private ImageIndexVal As String
    Private ComponentNameVal As String
    Private OrderVal As String
    Private EnabledVal As String

    ''' <summary>
    ''' The empty constructor leaves all ten attributes unset.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property ServiceLocation() As String
        Get
            Return ServiceLocationVal
        End Get
        Set(ByVal value As String)
            ServiceLocationVal = value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return CaptionVal
        End Get
        Set(ByVal value As String)
            CaptionVal = value
        End Set
    End Property
    Public Property ClassName() As String
        Get
            Return ClassNameVal
        End Get
        Set(ByVal value As String)
            ClassNameVal = value
        End Set
    End Property
    Public Property InterfaceLocation() As String
        Get
            Return InterfaceLocationVal
        End Get
        Set(ByVal value As String)
            InterfaceLocationVal = value
        End Set
    End Property
    Public Property ImageList() As String
        Get
            Return ImageListVal
        End Get
        Set(ByVal value As String)
            ImageListVal = value
        End Set
    End Property
    Public Property ImageToLoad() As String
        Get
            Return ImageToLoadVal
        End Get
        Set(ByVal value As String)
            ImageToLoadVal = value
        End Set
    End Property
    Public Property ImageIndex() As String
        Get
            Return ImageIndexVal
        End Get
        Set(ByVal value As String)
            ImageIndexVal = value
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
    Public Property Order() As String
        Get
            Return OrderVal
        End Get
        Set(ByVal value As String)
            OrderVal = value
        End Set
    End Property
    Public Property Enabled() As String
        Get
            Return EnabledVal
        End Get
        Set(ByVal value As String)
            EnabledVal = value
        End Set
    End Property
End Class
End Namespace

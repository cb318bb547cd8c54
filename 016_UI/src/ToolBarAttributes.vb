''' <summary>
''' Holds the settings for one toolbar button: caption, image name, sort order, method name,
''' component name, a test flag, a requirement string, the action tied to that requirement, and
''' whether the requirement passed. It also implements IComparer over Order, so an instance can
''' serve as the comparer in a sort such as ArrayList.Sort. Compare casts both arguments to
''' ToolBarAttributes, so items of any other type raise an invalid cast. The sign from
''' Order.CompareTo passes through a Stature variable before being returned as Integer, so the enum
''' only carries the number. checkReqAction exposes a checkReqActionStatus field as Integer, where 0
''' is invisible and 1 is disable, and other integers are stored without checks.
''' </summary>
Public Class ToolBarAttributes
    Implements IComparer
    Private CaptionVal As String
    Private ImageToLoadVal As String
    Private OrderVal As Integer
    Private MethodVal As String
    Private ComponentNameVal As String
    Private IsTestVal As Boolean
    Private checkReqVal As String
    Private checkReqActionVal As checkReqActionStatus
    Private checkReqPassedVal As Boolean

#Region " Enumerations "
    Enum Stature
        FirstGreaterThanSecond = 0
        SecondGreaterThanFirst = 1
        Equal = 2
    End Enum
    Enum checkReqActionStatus
        invisible = 0
        disable = 1
    End Enum
#End Region

    Public Property checkReqPassed() As Boolean
        Get
            Return checkReqPassedVal
        End Get
        Set(ByVal value As Boolean)
            checkReqPassedVal = value
        End Set
    End Property

    Public Property checkReqAction() As Integer
        Get
            Return checkReqActionVal
        End Get
        Set(ByVal value As Integer)
            checkReqActionVal = value
        End Set
    End Property


    Public Property checkReq() As String
        Get
            Return checkReqVal
        End Get
        Set(ByVal value As String)
            checkReqVal = value
        End Set
    End Property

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


    Public Property Order() As Integer
        Get
            Return OrderVal
        End Get
        Set(ByVal value As Integer)
            OrderVal = value
        End Set
    End Property

    Public Property ImageToLoad() As String
        Get
            Return ImageToLoadVal
        End Get
        Set(ByVal Value As String)
            ImageToLoadVal = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return CaptionVal
        End Get
        Set(ByVal Value As String)
            CaptionVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 when x.Order is less than y.Order, 1 when it is greater, and 0 when they are
    ''' equal. The Stature names do not describe these returned values.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim TbAFirst As ToolBarAttributes = x
        Dim TbASecond As ToolBarAttributes = y
        Dim eState As Stature

        ' Orders 2 and 5 give -1, 5 and 2 give 1, and equal orders give 0.
        eState = Math.Sign(TbAFirst.Order.CompareTo(TbASecond.Order))
        Return eState
    End Function

End Class

' Holds the record kept for one open form: an integer hash code, a display name and an object
' reference. Each value sits in a private field behind a read-write property that stores whatever
' it is given, with no checks.
Namespace belmemex.diagnostic
    Public Class OpenFormAttributes
        Private nameVal As String
        Private refVal As Object
        Private hashCodeVal As Integer
        Public Property hashCode() As Integer
            Get
                Return hashCodeVal
            End Get
            Set(ByVal value As Integer)
                hashCodeVal = value
            End Set
        End Property
        Public Property ref() As Object
            Get
                Return refVal
            End Get
            Set(ByVal value As Object)
                refVal = value
            End Set
        End Property
        Public Property name() As String
            Get
                Return nameVal
            End Get
            Set(ByVal value As String)
                nameVal = value
            End Set
        End Property

    End Class
End Namespace

' Holds one open form's entry for `OpenFormData`: the integer key it is filed under, a display
' name and a reference to the form itself. The properties are plain get/set with no checks, so
' `Nothing` or any other value is accepted.
Option Explicit On

Namespace belmemex.mce
    Public Class OpenFormAttributes
        Private nameVal As String
        Private refVal As Object
        Private hashCodeVal As Integer
        Public Sub New()
            'Nothing to do here
        End Sub
        ''' <summary>
        ''' This copies the key given to `OpenFormData.addForm`; changing it later does not re-key
        ''' the `Hashtable` entry.
        ''' </summary>
        Public Property hashCode() As Integer
            Get
                Return Me.hashCodeVal
            End Get
            Set(ByVal Value As Integer)
                hashCodeVal = Value
            End Set
        End Property
        Public Property ref() As Object
            Get
                Return Me.refVal
            End Get
            Set(ByVal Value As Object)

                refVal = Value
            End Set
        End Property
        Public Property name() As String
            Get
                Return Me.nameVal
            End Get
            Set(ByVal Value As String)

                nameVal = Value
            End Set
        End Property

    End Class
End Namespace

' Plain holder that pairs a form's hash-code key, a display name and an object reference, as
' stored by OpenFormData.addForm. It does no checking of its own.
Namespace belmemex.report

Public Class OpenFormAttributes

    Private nameVal As String
    Private refVal As Object
    Private hashCodeVal As Integer

    Property hashCode() As Integer
        Get
            Return hashCodeVal
        End Get
        Set(ByVal value As Integer)
            hashCodeVal = value
        End Set
    End Property

    ''' <summary>
    ''' Held as Object, so callers must cast it back to the form type they expect.
    ''' </summary>
    Property ref() As Object
        Get
            Return refVal
        End Get
        Set(ByVal value As Object)
            refVal = value
        End Set
    End Property

    Property name() As String
        Get
            Return nameVal
        End Get
        Set(ByVal value As String)
            nameVal = value
        End Set
    End Property

End Class
End Namespace

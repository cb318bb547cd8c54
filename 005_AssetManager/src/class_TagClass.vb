''' <summary>
''' Holder classes: NamePlateTag has public fields for a data row, a field name, flags and numeric
''' limits, and NamePlateTextBoxTag wraps two strings.
''' </summary>
Public Class NamePlateTag
    Public row As DataRow
    Public field As String
    Public required As Boolean
    Public updateable As Boolean
    Public drive_required As Boolean = False
    Public decimalPoint As Integer
    Public maximumTextLength As Integer
End Class

Public Class NamePlateTextBoxTag
    Private nameVal As String
    Private dataTypeVal As String
    ''' <summary>
    ''' Typed Object but backed by a String, so an assigned value is converted to text when set.
    ''' </summary>
    Public Property name As Object
        Get
            Return nameVal
        End Get
        Set(ByVal value As Object)
            nameVal = value
        End Set
    End Property
    Public Property dataType As Object
        Get
            Return dataTypeVal
        End Get
        Set(ByVal value As Object)
            dataTypeVal = value
        End Set
    End Property
End Class

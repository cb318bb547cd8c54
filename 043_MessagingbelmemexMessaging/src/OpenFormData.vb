''' <summary>
''' Keeps a single registry of open forms keyed by an integer hash code. OpenFormAttributes holds a
''' form's code, name and object reference. OpenFormData, reached through GetInstance, stores these
''' entries in a Hashtable and tracks a selected form number. Callers add a form under its code,
''' then look it up, remove it or read count.
''' </summary>
Public Class OpenFormAttributes
    Private nameVal As String
    Private refVal As Object
    Private hashCodeVal As Integer

    Public Sub New()

    End Sub

    Public Property hashCode() As Integer
        Get
            Return hashCodeVal
        End Get
        Set(ByVal Value As Integer)
            hashCodeVal = Value
        End Set
    End Property

    Public Property ref() As Object
        Get
            Return refVal
        End Get
        Set(ByVal Value As Object)
            refVal = Value
        End Set
    End Property

    Public Property name() As String
        Get
            Return nameVal
        End Get
        Set(ByVal Value As String)
            nameVal = Value
        End Set
    End Property
End Class

Public Class OpenFormData
    ''' <summary>
    ''' Created lazily on the first GetInstance call. The private constructor keeps other code from
    ''' making a second instance.
    ''' </summary>
    Private Shared myInstance As OpenFormData
    Private formList As System.Collections.Hashtable = New System.Collections.Hashtable()
    Private selectedFormVal As Integer = -1
    Private formCount As Integer

    Private Sub New()

    End Sub

    Friend Shared Function GetInstance() As OpenFormData
        If myInstance Is Nothing Then
            myInstance = New OpenFormData
        End If
        Return myInstance
    End Function


    ''' <summary>
    ''' Hashtable.Add throws if hashCode is already present, so a code can be registered again only
    ''' after removeForm.
    ''' </summary>
    Public Sub addForm(ByVal hashCode As Integer, ByVal name As String, ByRef ref As Object)
        Dim data As OpenFormAttributes = New OpenFormAttributes()

        data.hashCode = hashCode
        data.name = name
        data.ref = ref

        formList.Add(hashCode, data)
    End Sub

    Public Sub removeForm(ByVal hashCode As Integer)
        formList.Remove(hashCode)
    End Sub

    ''' <summary>
    ''' Returns the stored OpenFormAttributes rather than the form, or Nothing when the code is
    ''' absent. Use its ref to reach the form.
    ''' </summary>
    Public Function getForm(ByVal hashCode As Integer) As Object
        getForm = formList(hashCode)
    End Function

    Public Property selectedForm() As Integer
        Get
            ' Overwrites the stored value as well, so a selection made before the list emptied is
            ' not kept.
            If formList.Count < 1 Then
                selectedFormVal = -1
            End If
            Return selectedFormVal
        End Get
        Set(ByVal Value As Integer)
            selectedFormVal = Value
        End Set
    End Property

    Public ReadOnly Property count() As Integer
        Get
            Count = formList.Count
        End Get
    End Property
End Class

' Keeps one shared registry of open forms, keyed by an integer hash code, together with a
' selected-form index. Callers inside the assembly get the single instance through GetInstance,
' then add, look up and remove entries. Each entry is an OpenFormAttributes record built in
' addForm.
Namespace belmemex.diagnostic
    Public Class OpenFormData
        ' **************************************************
        'this code makes the class singleton
        ' **************************************************
        Private Shared myInstance As OpenFormData

        Private Sub New()
        End Sub

        Friend Shared Function GetInstance() As OpenFormData
            ' The instance is created on the first request, and every later call returns that same
            ' object.
            If myInstance Is Nothing Then
                myInstance = New OpenFormData()
            End If
            Return myInstance

        End Function
        ' **************************************************
        Dim formList As New Hashtable
        Dim selectedFormVal As Integer = -1
        Dim formCount As Integer

        Public Sub addForm(ByVal hashCode As Integer, ByVal name As String, ByRef ref As Object)
            Dim newAttribute As OpenFormAttributes = New OpenFormAttributes
            newAttribute.hashCode = hashCode
            newAttribute.name = name
            newAttribute.ref = ref
            ' Hashtable.Add throws if this hash code is already registered, so a form must be
            ' removed before it can be added again.
            formList.Add(hashCode, newAttribute)
        End Sub
        Public Sub removeForm(ByVal hashCode As Integer)
            ' Removing a hash code that is not registered does nothing.
            formList.Remove(hashCode)
        End Sub
        Public Function getForm(ByVal hashCode As Integer) As Object
            ' Returns the OpenFormAttributes record rather than the form itself, or Nothing when
            ' the key is absent.
            Return formList.Item(hashCode)
        End Function
        Public Property selectedForm() As Integer
            Get
                ' When no forms are registered, the selection is reset to -1, the same value it
                ' starts with before anything is chosen.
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
                Return formList.Count

            End Get
        End Property
    End Class
End Namespace

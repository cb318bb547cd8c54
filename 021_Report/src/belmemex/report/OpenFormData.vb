' Single shared registry of open forms, keyed by hash code, holding one OpenFormAttributes record
' per form plus the currently selected key. Callers get it through GetInstance, register forms
' with addForm and unregister them with removeForm.
Namespace belmemex.report
Public Class OpenFormData

    Private Shared myInstance As OpenFormData
    Private formList As New HashTable
    Private selectedFormVal As Integer = -1
    Private formCount as Integer 
    
    ''' <summary>
    ''' The private constructor makes GetInstance the only way to obtain an instance. Its first call
    ''' creates the instance, and later calls return that same one.
    ''' </summary>
    Private Sub New()
    
    End Sub
    
    Friend Shared Function GetInstance() As OpenFormData
        If myInstance Is Nothing Then

            myInstance = New OpenFormData()

        End If

        Return myInstance

    End Function
    
    Public Sub addForm(ByVal hashCode As Integer, ByVal name As String, ByRef ref As Object)
    
        Dim formVar As New OpenFormAttributes()
        formVar.hashCode = hashCode
        formVar.name = name
        formVar.ref = ref
        ' Hashtable.Add throws ArgumentException if the hash code is already registered, so a form
        ' must be removed before it is added again.
        formList.Add(hashCode, formVar)
        
    End Sub

    Public Sub removeForm(ByVal hashCode As Integer)
        ' Removing a key that is not present does nothing.
        formList.Remove(hashCode)
    End Sub

    Public Function getForm(ByVal hashCode As Integer) As Object
        ' Returns the OpenFormAttributes record, not the form itself, or Nothing for an unknown
        ' key; read its ref for the form.
        Return formList.Item(hashCode)
    End Function

    Public Property selectedForm() As Integer
        Get
            ' Reading resets the selection to -1 whenever the list is empty, so a stale key is not
            ' returned after every form is removed.
            If formList.Count < 1 Then selectedFormVal = -1
            Return selectedFormVal
        End Get
        Set(ByVal value As Integer)
            selectedFormVal = value
        End Set
    End Property
    
    Public ReadOnly Property count() As integer 
        Get
            Return formList.Count
        End Get
    End Property
End Class
End Namespace

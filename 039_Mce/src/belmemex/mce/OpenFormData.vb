' Keeps one shared registry of open forms, keyed by an integer hash code, plus the code of the
' selected form. Callers get the single instance from `GetInstance`, add entries with `addForm`
' and drop them with `removeForm`. `selectedForm` reads back as -1 once the registry is empty.
Option Explicit On 
Namespace belmemex.mce
    Public Class OpenFormData

        Private Shared myInstance As OpenFormData
        Private formList As New Hashtable
        ''' <summary>
        ''' -1 stands for no selection.
        ''' </summary>
        Private selectedFormVal As Integer = -1
        Private formCount As Integer
        Private Sub New()
            ' Do nothing
        End Sub

        'Singleton Get the instance of the class when using the class 
        Friend Shared Function GetInstance() As OpenFormData

            ' The instance is created on the first call and reused after that.
            If myInstance Is Nothing Then
                myInstance = New OpenFormData
            End If
            Return myInstance
        End Function

        Public Sub addForm(ByVal hashCode As Integer, ByVal name As String, ByRef ref As Object)
            Dim formObj As New OpenFormAttributes

            formObj.hashCode = hashCode
            formObj.name = name
            formObj.ref = ref
            ' `Hashtable.Add` throws `ArgumentException` when the hash code is already registered,
            ' so each form must be removed before it is added again.
            formList.Add(hashCode, formObj)
        End Sub
        Public Sub removeForm(ByVal hashCode As Integer)
            ' Removing a code that isn't registered does nothing.
            formList.Remove(hashCode)
        End Sub
        Public Function getForm(ByVal hashCode As Integer)
            ' A code that isn't registered returns `Nothing`, not an error.
            Return formList.Item(hashCode)
        End Function

        Public Property selectedForm() As Integer
            Get
                ' make sure that the last from removed from the from list was not an active form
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
                Return Me.formList.Count
            End Get
        End Property
    End Class

End Namespace

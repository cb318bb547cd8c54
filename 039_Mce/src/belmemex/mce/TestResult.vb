' Bundles one test's outcome into public fields for the side that receives it. The full
' constructor fills the title, type, leads, the result value n, the unit, the message and the
' section id. TestSuccess, AlertAlarm, Tag and isLeadCheck are left for the caller to set, and
' HasAlarm only checks whether AlertAlarm has been assigned.
Namespace belmemex.mce

    ''' <summary>
    ''' written for MCE to send test results to Task
    ''' </summary>
    Public Class TestResult
        Public TestPerformedTitle As String
        Public LeadOne As Integer
        Public LeadTwo As Integer
        ''' <summary>
        ''' Holds the result as Object, so a reader must cast it back to whatever type the producer
        ''' stored.
        ''' </summary>
        Public n As [Object]
        Public TestSuccess As Boolean
        Public Unit As String
        Public StatusMessage As String
        Public TestType As String
        Public CallingClass As Object
        Public AlertAlarm As AlarmDisplay
        Public AssetSectionId As Integer
        Public Tag As Object

        Public isLeadCheck As Boolean = False

        ''' <summary>
        ''' Leaves every field at its default, for callers that assign the fields one by one.
        ''' </summary>
        Sub New()

        End Sub

        Sub New(ByRef callingClass As Object, ByVal testPerformedTitle As String, ByVal testType As String, ByVal leadOne As Integer, ByVal leadTwo As Integer, ByVal testResult As [Object], ByVal unit As String, ByVal statusmessage As String, ByVal assetSectionId As Integer)


            Me.CallingClass = callingClass
            Me.TestPerformedTitle = testPerformedTitle
            Me.LeadOne = leadOne
            Me.LeadTwo = leadTwo
            Me.n = testResult
            Me.Unit = unit
            Me.StatusMessage = statusmessage
            Me.TestType = testType
            Me.AssetSectionId = assetSectionId
        End Sub


        Public Function HasAlarm() As Boolean
            If AlertAlarm Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function
    End Class

End Namespace

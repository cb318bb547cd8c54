' Turns a numeric execution status into a translated message and caption for a test-cancelled
' notice.
Imports belmemex.util
Imports belmemex.InformUser
Public Class ExecutionStatusMessageBuilder


    Private g_executionStatus As Integer = 0

    Public Sub New(ByVal executionStatus As Integer)
        g_executionStatus = executionStatus
    End Sub

    Public Function getStatusMessage() As String
        Dim status As String = ""


        ' Only 0, 2 and 3 have their own texts. Status 1, negative numbers and any other value
        ' fall through to the generic text.
        Select Case g_executionStatus
            Case 0
                status = MultiLang.Translate("Tester not responding")
            Case 2
                status = MultiLang.Translate("Cancelled by user")
            Case 3
                status = MultiLang.Translate("Cancelled by application")
            Case Else
                status = MultiLang.Translate("UnIdentified Problem")
        End Select


        getStatusMessage = status


    End Function

    Public Function getMessgeCaption() As String
        '/// build the message
        Dim caption As String = MultiLang.Translate("Test Cancelled")
        getMessgeCaption = caption
    End Function


End Class

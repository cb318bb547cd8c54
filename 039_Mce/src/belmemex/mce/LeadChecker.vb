' Checks a test's leads one by one on the tester object and data store handed to the constructor.
' TestAllLeads walks the leads and stops at the first TestResult that fails or at a user stop,
' closing the comm port on a stop.
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class LeadChecker
    Public Delegate Sub LeadTestResultEventHandler(result As TestResult)
    Public Event LeadTestResult As LeadTestResultEventHandler
    Public Sub New(ByRef mceRun As Object, ByRef data As MceTestDataStore)
        If mceRun IsNot Nothing Then
            'copy test run object
            _mceRun = mceRun
        End If
        _data = data
    End Sub

    Private _mceRun As Object
    Private _data As MceTestDataStore

    ''' <summary>
    ''' Lead 3 has a name only on section 5; any other section, and any lead outside 1 to 4, gives
    ''' an empty string.
    ''' </summary>
    Private Function GetTestPerformedName(ByVal leadNumber As Integer) As String
        Dim value As String = ""
        Select Case leadNumber
            Case 1
                If _data.BelmemexAssetSectionId = 4 Then
                    value = MultiLang.Translate("Res. Lead 1")
                Else
                    value = MultiLang.Translate("Res. Lead 4")
                End If
            Case 2
                If _data.BelmemexAssetSectionId = 4 Then
                    value = MultiLang.Translate("Res. Lead 2")
                Else
                    value = MultiLang.Translate("Res. Lead 3")
                End If
            Case 3
                If _data.BelmemexAssetSectionId = 5 Then
                    value = MultiLang.Translate("Res. Lead 3")
                End If
            Case 4
                value = MultiLang.Translate("Lead Res. Ground")
        End Select
        Return value
    End Function

    Public Function TestAllLeads(ByVal NumOfLeads As Integer) As Boolean
        ' The last pass tests lead 4 rather than lead NumOfLeads, so a count of 3 tests leads 1, 2
        ' and 4. A count below 1 tests nothing and returns True, and Nothing passes 0 as the pass
        ' number.
        For currentLead As Integer = 1 To NumOfLeads
            If _data.UserStopTest Then
                _mceRun.CloseCommport(_data.isPractice)
                Return False
            End If
            If currentLead = NumOfLeads Then
                If Not TestLead(4, Nothing).TestSuccess Then Return False
            Else
                If Not TestLead(currentLead, Nothing).TestSuccess Then Return False
            End If
        Next
        Return True
    End Function

End Class
End Namespace

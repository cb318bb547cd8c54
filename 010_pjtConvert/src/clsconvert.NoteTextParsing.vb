' Cleans up and classifies free-text notes and fetches a stored pre-test message. RemoveEndOfNotes
' drops a trailing end marker, getConditionCode turns the keywords in the text into a numeric code
' returned as a string, and GetReconPreTestMsg reads a message from the database over the class's
' shared _sqlConnection. Each method catches its own errors, writes the details with PrintLine to
' the open file number passed in as ifilenum, and returns a fallback value instead of throwing.
Imports System.Data.SqlClient

Partial Public Class clsconvert

    Public Delegate Sub FoundErrorEventHandler(ByVal ErrorNumber As Integer, ByVal ErrorDescription As String)

    Public Function RemoveEndOfNotes(ByVal msg As String, ByVal ifilenum As Short) As String
        Try
            Dim endIdx As Integer
            Dim NewMsg As String

            endIdx = msg.LastIndexOf("END OF NOTES")
            ' LastIndexOf finds the final marker, so any earlier copies stay in the text. A marker
            ' at index 0 fails the > 0 test and is kept, with the text only trimmed; for example,
            ' "abc END OF NOTES" becomes "abc".
            If endIdx > 0 Then
                NewMsg = msg.Substring(0, endIdx).Trim()
            Else
                NewMsg = msg.Trim()
            End If

            Return NewMsg
        Catch ex As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function RemoveEndOfNotes: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "msg: " & msg & vbCrLf)
            ' On failure the input is returned untrimmed, so callers still get usable text.
            Return msg
        End Try

    End Function
    ''' <summary>
    ''' Codes are Un-Assigned -1, Good 0, Observe 1, Caution 5, Severe 10. Only the first two
    ''' keywords found, taken in that order, are compared, and the one that appears later in the
    ''' text wins.
    ''' </summary>
    Public Function getConditionCode(ByVal msg As String, ByVal ifilenum As Short) As String
        Try
            Dim UnassignedIdx, ReconGoodIdx, ReconObserveIdx, ReconCautionIdx, ReconSevereIdx As Integer
            ' -2 marks "no branch assigned a code" and is turned into -1 before returning.
            Dim WinningIdx As Integer = -2

            ' IndexOf is case-sensitive. A keyword at index 0 passes every >= 0 test below and
            ' counts as present.
            UnassignedIdx = msg.IndexOf("Un-Assigned")
            ReconGoodIdx = msg.IndexOf("Good")
            ReconObserveIdx = msg.IndexOf("Observe")
            ReconCautionIdx = msg.IndexOf("Caution")
            ReconSevereIdx = msg.IndexOf("Severe")

            'Bad way here to find out the max of idx
            If UnassignedIdx >= 0 Then
                ' Example: "Un-Assigned ... Good" gives UnassignedIdx 0 and ReconGoodIdx 15; 0 >
                ' 15 is false, so the result is 0 (Good, the later word).
                If ReconGoodIdx >= 0 Then
                    If UnassignedIdx > ReconGoodIdx Then
                        WinningIdx = -1
                    Else
                        WinningIdx = 0
                    End If
                ElseIf ReconObserveIdx >= 0 Then
                    If UnassignedIdx > ReconObserveIdx Then
                        WinningIdx = -1
                    Else
                        WinningIdx = 1
                    End If
                ElseIf ReconCautionIdx >= 0 Then
                    If UnassignedIdx > ReconCautionIdx Then
                        WinningIdx = -1
                    Else
                        WinningIdx = 5
                    End If
                Else
                    ' With no other keyword present, ReconSevereIdx may be -1, so any found
                    ' Un-Assigned index is greater and the result is -1.
                    If UnassignedIdx > ReconSevereIdx Then
                        WinningIdx = -1
                    Else
                        WinningIdx = 10
                    End If
                End If
            ElseIf ReconGoodIdx >= 0 Then
                If ReconObserveIdx >= 0 Then
                    If ReconGoodIdx > ReconObserveIdx Then
                        WinningIdx = 0
                    Else
                        WinningIdx = 1
                    End If
                ElseIf ReconCautionIdx >= 0 Then
                    If ReconGoodIdx > ReconCautionIdx Then
                        WinningIdx = 0
                    Else
                        WinningIdx = 5
                    End If
                Else
                    If ReconGoodIdx > ReconSevereIdx Then
                        WinningIdx = 0
                    Else
                        WinningIdx = 10
                    End If
                End If
            ElseIf ReconObserveIdx >= 0 Then
                If ReconCautionIdx >= 0 Then
                    If ReconObserveIdx > ReconCautionIdx Then
                        WinningIdx = 1
                    Else
                        WinningIdx = 5
                    End If
                Else
                    If ReconObserveIdx > ReconSevereIdx Then
                        WinningIdx = 1
                    Else
                        WinningIdx = 10
                    End If
                End If
            ElseIf ReconCautionIdx >= 0 OrElse ReconSevereIdx >= 0 Then
                ' When neither word is found, this branch is skipped and WinningIdx stays -2.
                If ReconCautionIdx > ReconSevereIdx Then
                    WinningIdx = 5
                Else
                    WinningIdx = 10
                End If
            End If

            If WinningIdx = -2 Then WinningIdx = -1 'This recon result can't match either keywords.

            Return CStr(WinningIdx)
        Catch ex As Exception
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function getConditionCode: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "msg: " & msg & vbCrLf)
            Return "-1"
        End Try

    End Function
    Public Function GetReconPreTestMsg(ByVal asset_type_id As String, ByVal test_type_id As String, ByVal ifilenum As Short) As String
        Dim ds As New DataSet
        Dim cmdstr As String

        Try
            cmdstr = "SELECT * From ref_belmemex_pre_test_msgs WHERE test_type_id = @test_type_id"
            Dim cmd As New SqlDataAdapter(cmdstr, _sqlConnection)
            ' A Nothing test_type_id is sent as DBNull, so the query matches no rows rather than
            ' failing on the parameter.
            cmd.SelectCommand.Parameters.AddWithValue("@test_type_id", If(test_type_id, CObj(DBNull.Value)))
            cmd.Fill(ds, "ref_belmemex_pre_test_msgs")

            ' The first returned row is used. No rows, or a null message, throws and falls into
            ' the handler.
            Return CStr(ds.Tables("ref_belmemex_pre_test_msgs").Rows(0)("message"))
        Catch ex As Exception
            ' asset_type_id is used only here, for logging; the query does not filter on it.
            PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function GetReconPreTestMsg: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "test_type_id: " & test_type_id & " asset_type_id: " & asset_type_id & vbCrLf)
            Return ""
        End Try
    End Function
End Class

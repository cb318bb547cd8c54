''' <summary>
''' Reads the MCIRunM component's MTap serial number and treats a value that parses as a positive
''' integer as a connected MTap. IsConnected returns that test directly. For example, "12" gives
''' True, while "0", "-3" or "abc" give False, because a failed TryParse leaves the value at 0.
''' SetMtapInfoOnATD acts only on MTap-capable hardware. A positive serial is stored as the test's
''' MTap ID and the test's m_UsingMtapPT flag is copied to the component. Any other input clears the
''' ID and sets UsingMTapPT to False.
''' </summary>
Public Class Mtap


    Public Shared Function IsConnected(ByVal mciRunMRef As Object) As Boolean
        Dim serialnumber As Integer = 0
        Integer.TryParse(mciRunMRef.MTapSerialNumber, serialnumber)
        Select Case serialnumber
            Case Is > 0
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Shared Sub SetMtapInfoOnATD(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData)
        Try
            Dim uiRef = atd.GetUIRef
            If EmaxInterface.GetHadwareCapabilities.IsMtapCapable Then
                Dim _MciRunM_E As Object = uiRef.getComponentRef("MCIRunM")
                Dim scannedMtapSerialNumber As String = _MciRunM_E.MTapSerialNumber
                Dim mtapSerialNumber As Integer = 0
                If Integer.TryParse(scannedMtapSerialNumber, mtapSerialNumber) Then
                    If mtapSerialNumber <= 0 Then
                        atd.com.m_MTapID = ""
                        _MciRunM_E.UsingMTapPT = False
                    Else
                        atd.com.m_MTapID = mtapSerialNumber.ToString
                        _MciRunM_E.UsingMTapPT = atd.com.m_UsingMtapPT
                    End If
                Else
                    atd.com.m_MTapID = ""
                    _MciRunM_E.UsingMTapPT = False
                End If
                Debug.WriteLine(" UsingMtapPT set to: " & _MciRunM_E.usingMtapPT)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


End Class

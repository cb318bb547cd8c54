''' <summary>
''' Wires the calculation log to the online object that the constructor takes from the UI's MCIRunM
''' component. The ActiveTestData overload always hands the UI to EmaxCalculations. Only when the
''' hardware reports extended engineering log support does it also pass the online object, the
''' release status for the test's assembly location and the test name. The string overload only sets
''' the test name, under the same check. Errors go to Debug.DisplayError.
''' </summary>
Public Class CalculationLog


    Private _onlineObj As Object

    Private _uiRef As Object
    Public Sub New(ByVal uiRef As Object)
        _uiRef = uiRef
        _onlineObj = _uiRef.getComponentRef("MCIRunM").Online
    End Sub

    Public Sub SetupCalculationLog(ByVal ATD As ZenroLin.belmemex.emax.ActiveTestData)
        Try
            EmaxCalculations.UI = _uiRef

            If EmaxInterface.GetHadwareCapabilities.SupportsExtendedEngineeringLog Then
                EmaxCalculations.OnLine = _onlineObj
                EmaxCalculations.ReleaseStatus = EmaxConfiguration.GetReleaseStatus(ATD.assemblyLocation)
                _onlineObj.TestName = ATD.com.m_TestName
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub


    Public Sub SetupCalculationLog(ByVal TestName As String)
        Try
            If EmaxInterface.GetHadwareCapabilities.SupportsExtendedEngineeringLog Then
                _onlineObj.TestName = TestName
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub


End Class

' Takes a resistance-to-ground measurement and reports it, either as a full polarization index run
' or as a single reading. CalcResistance closes the tester's port and resets the resistance
' statuses and no-response flag in the shared data store. It then chooses the path by DoPiTest,
' and each path reports its TestResult through the status updater. GetUntestedResCorrected marks
' the corrected resistance untested; it runs before a measurement in TestResisToGnd and again
' after a user stop.
Imports belmemex.util
Namespace belmemex.mce
Partial Public Class ResistanceCalculator
    Private _data As MceTestDataStore
    Private _MceRun
    Private _statusUpdater As TestStatusUpdater
    Private _refs As ReferenceObjects
    Private _alarmDisplay As AlarmDetection
    Public Sub New(ByRef dataStore As MceTestDataStore,  ByRef references As ReferenceObjects,ByRef mceRunRef As Object, ByRef statusUpdaterRef As TestStatusUpdater)
        _refs = references
        _data = dataStore
        _MceRun = mceRunRef
        _statusUpdater = statusUpdaterRef
        _alarmDisplay = New AlarmDetection(_refs)
    End Sub

    ''' <summary>
    ''' Adds the corrected-resistance alarm with data status 3 and no colour, then sets both
    ''' resistance statuses to 1.
    ''' </summary>
    Public Sub GetUntestedResCorrected(CellRow As Integer)
        Dim alarmDispStr As String = ""
        _alarmDisplay.AddAlertAlarm(_data, _data.CorrRes, _data.belmemex_mloc_over_id_CorrRes, alarmDispStr, Nothing, 3, _data.belmemex_mloc_type_id_CorrRes, 1)
        _data.CorrResDataStatus = 1
        _data.ResDataStatus = 1
    End Sub

    Public Function TestResisToGnd(Lead1 As Integer) As Boolean
        ' Marks the corrected resistance untested before measuring. LowVoltOn is cleared whatever
        ' CalcResistance returns.
        GetUntestedResCorrected(_data.ResCorrLoc)
        Dim retval As Boolean = CalcResistance(_data.UserStopTest)
        _data.LowVoltOn = False
        Return retval
    End Function

    Public Function CalcResistance(ByRef userStopTest As Boolean) As Boolean
        Try
            Dim retval As Integer = _MceRun.CloseCommport(_data.isPractice)
            ' One-second pause only when PauseIsOn is set.
            If _data.PauseIsOn Then ClsUtil.pause(1000)
            _data.ResDataStatus = 1
            _data.CorrResDataStatus = 1
            _data.PIMCENotRespond = False

            If _data.DoPiTest Then
                ' This path returns True unless an exception is thrown; the run's own success
                ' travels in the reported TestResult.
                Dim pitest As PolarizationIndexTest = New PolarizationIndexTest(_refs, _statusUpdater)
                Dim pitestResult As TestResult = pitest.RunTest(_data, _MceRun)
                _statusUpdater.ReportTestResult(pitestResult)
            Else
                Dim resistanceReader As New ResistanceReader(_data, _statusUpdater, _refs)
                Dim errorCode As Boolean = resistanceReader.ReadResistance(_data.Res, _data.ChargeTime)
                Dim testName As String = ""
                ' Section 4 is labelled lead 1; any other section is labelled lead 4.
                If _data.BelmemexAssetSectionId = 4 Then
                    testName = MultiLang.Translate("Res. Lead 1 to Gnd")
                Else
                    testName = MultiLang.Translate("Res. Lead 4 to Gnd")
                End If

                Dim resistanceReading As New TestResult(Me, testName, "ResToGnd", 1, 4, _data.Res, MultiLang.Translate("Mohm"), _data.StatusMessage, _data.BelmemexAssetSectionId)
                ' The corrected value is worked out only when the user did not stop.
                If _data.UserStopTest = False Then
                    GetResCorrected(resistanceReading)
                End If

                resistanceReading.AlertAlarm = New ResistanceAlarms(_refs).GenerateAlarm(_data)
                ' The result is reported either way. A false from ReadResistance makes this method
                ' return False before the user-stop check below.
                If errorCode = False Then
                    _statusUpdater.ReportTestResult(resistanceReading)
                    Return False
                Else
                    _statusUpdater.ReportTestResult(resistanceReading)
                End If
            End If

            ' After a user stop on either path, the corrected resistance is marked untested again,
            ' overriding what the measurement set.
            If _data.UserStopTest Then
                GetUntestedResCorrected(_data.ResCorrLoc)
            End If
            Return True

        Catch ex As Exception
            ' Any exception is shown and turned into False.
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

End Class
End Namespace

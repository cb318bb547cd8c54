' Runs a timed resistance reading through a late-bound MCE tester object. ReadResistance powers
' the tester up through InitializeTester and takes one reading per loop pass for the charge time.
' Each reading is graded into the shared MceTestDataStore by SetStatusFlags, or by
' EncounteredLowLimitException on a low-limit trip, and the last value then goes to CheckValues
' before the discharge. Each tester step counts only a result of 1 as success; on any other code
' the helper reports it through TestStartError, closes the port with internalNoDischarge and
' returns False. Practice mode takes no readings and only advances progress.
Imports belmemex.util
Imports System.Math
Imports belmemex.util.MultiLang


Namespace belmemex.mce
    Partial Public Class ResistanceReader
        ''' <summary>
        ''' Resolved from the UI component MCERunNet; as an Object, every call made on it is bound
        ''' at run time.
        ''' </summary>
        Private MceRun As Object
        Private data As MceTestDataStore
        Private statusUpdater As TestStatusUpdater
        Private refs As ReferenceObjects
        ''' <summary>
        ''' One checker instance serves both low-limit checks for the whole life of this reader.
        ''' </summary>
        Private _limitChecker As MceBufferedLowLimitChecker

        ''' <summary>
        ''' The tester control is looked up once here, so each later call in this class uses the
        ''' same component.
        ''' </summary>
        Public Sub New(ByRef dataRef As MceTestDataStore, ByRef statusUpdaterRef As TestStatusUpdater, ByRef references As ReferenceObjects)
            data = dataRef
            statusUpdater = statusUpdaterRef
            refs = references
            MceRun = references.UI.getcomponentref("MCERunNet")
            _limitChecker = New MceBufferedLowLimitChecker
        End Sub


        Private Sub SomethingWithTimeThatSeemsToDoNothing(ByVal chargeTime As Integer)

            Try
                Dim voltTimeTimeSpan As DateTime
                Dim tempString As String
                If chargeTime = 0 Then Exit Sub
                If chargeTime Mod 60 = 0 Then
                    Dim minutes As Integer = chargeTime / 60
                    tempString = "11:" & 60 - minutes & ":00 PM"
                    Dim dt As New DateTime(2010, 3, 23, 23, 0, 0)
                    Dim temptime As Integer = (60 - minutes)
                ElseIf chargeTime > 60 Then
                    Dim minutes As Integer = chargeTime / 60
                    Dim seconds As Integer = chargeTime Mod 60

                    tempString = "#11:" & 60 - minutes & ":" & 60 - seconds & " PM#"
                Else
                    tempString = "#11:59:" & (60 - chargeTime) & " PM#"
                End If
                voltTimeTimeSpan = CDate(tempString)

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub


        ''' <summary>
        ''' Returns True only when the loop, the second tolerance check and the value check all
        ''' finish. A False from a tester step or a low-limit trip returns early, and an exception
        ''' leaves lStatus at its default False. On return measuredResistance holds the last
        ''' reading, clamped to 0 or to OverRangePlotValue.
        ''' </summary>
        Public Function ReadResistance(ByRef measuredResistance As Single, ByVal chargeTime As Integer) As Boolean
            Const preReturnValue As String = ""
            Dim lStatus As Boolean

            ' Counts the passes made in this call; for example, chargeTime 30 gives 30 passes, and
            ' chargeTime 0 or less skips the loop.
            Dim i As Single
            Dim isPractice As Boolean = data.isPractice
            Dim resistanceHasxceeded2000 As Boolean
            ' These flags are never cleared inside the loop, so after one out-of-range reading
            ' every later SetStatusFlags call in this run still sees it.
            Dim overRangeError As Boolean
            Dim zeroValueError As Boolean
            SomethingWithTimeThatSeemsToDoNothing(chargeTime)

            Try
                If Not InitializeTester(isPractice) Then Return False

                statusUpdater.TestStatusUpdate(TranslateFormat("Testing at {0} volts", data.DefVolt1))

                If chargeTime > 0 Then
                    statusUpdater.TestStatusUpdate(TranslateFormat("Charging circuit for {0} seconds", chargeTime))
                Else
                    statusUpdater.TestStatusUpdate(TranslateFormat("Charge time set to 0 seconds", chargeTime))

                End If

                ' Each pass is one reading, or in practice mode one optional one-second pause; a
                ' stop request is seen at the top of the next pass.
                While i < chargeTime

                    If data.UserStopTest Then
                        Exit While
                    End If

                    If isPractice Then
                        Pause()
                        i += 1
                        statusUpdater.UpdateSubTestProgressChanged(i)

                        If i Mod 10 = 0 Then
                            statusUpdater.UpdateSubTestProgressChanged(i)
                        End If

                    Else
                        If Not MeasureResistance(measuredResistance, data.TestsCompleted, data.Location, isPractice) Then Return False


                        ' On a trip the statuses are marked as tripped and the call returns False
                        ' before any further reading.
                        If LowLimitWasTriggered(data.DefVolt1, measuredResistance, data.DefLowLimResis) Then
                            EncounteredLowLimitException()
                            Return False
                        End If


                        ' A reading of -3 becomes 0 and sets zeroValueError. Any reading at or
                        ' above OverRangeValue is replaced by OverRangePlotValue and sets
                        ' overRangeError.
                        If measuredResistance <= 0 Then
                            measuredResistance = 0
                            zeroValueError = True
                        ElseIf (measuredResistance >= data.OverRangeValue) Then
                            measuredResistance = data.OverRangePlotValue
                            overRangeError = True
                        End If

                        ' SetStatusFlags adds this reading to TestsCompleted, which
                        ' MeasureResistance uses to pick its start code on the next pass.
                        SetStatusFlags(overRangeError, zeroValueError, chargeTime)

                        i += 1
                        statusUpdater.UpdateSubTestProgressChanged(i)

                        If i Mod 10 = 0 Then
                            statusUpdater.UpdateSubTestProgressChanged(CInt(i))
                        End If

                        ' After this discharge the loop ends at the top of the next pass, and the
                        ' check after the loop calls internalDischarge again.
                        If (data.UserStopTest) Then
                            statusUpdater.TestStatusUpdate(Translate("Test Exit Requested"))
                            If Not internalDischarge(chargeTime) Then Return False

                        End If
                    End If
                End While
                ' InitializeTester already ran this check before charging; running it again here
                ' requires the voltage to still be within tolerance afterwards.
                If Not RunHighVoltageToleranceCheck(data.DefVolt1, isPractice) Then Return False


                statusUpdater.TestStatusUpdate(TranslateFormat("Measured Resistance = {0}", measuredResistance))

                ' A value of -9999 is reported as unreadable data; after the discharge the call
                ' still goes on to CheckValues.
                If measuredResistance = -9999 Then
                    statusUpdater.TestStatusUpdate(Translate("Unable To Read Data"))
                    If Not internalDischarge(chargeTime) Then Return False

                End If

                If data.UserStopTest Then
                    If Not internalDischarge(chargeTime) Then Return False

                End If

                ' Only the final reading is passed for checking, not any value built from the
                ' earlier passes.
                Dim lCheck As New CheckValues(data, refs)

                lCheck.CheckValue(data.ResDataStatus, data.belmemex_mloc_over_id_Res, data.belmemex_mloc_type_id_Res, measuredResistance, 0, False, data.DefVolt1, True, preReturnValue, 0, data.TechTypeId, Nothing)
                ' A completed reading ends as the standard test's does: the supply off and the voltage's decay watched
                ' (DeEnergizedCheck), which closes the port before the next section powers the tester on.
                If Not data.UserStopTest Then internalDischarge(chargeTime)

                lStatus = True


            Catch ex As Exception
                Debug.DisplayError(ex, "")

            End Try

            Return lStatus
        End Function




        ''' <summary>
        ''' Counts the reading and sets status codes at fixed counts. At 6, a set flag makes
        ''' DADataStatus 2. At 12, a set flag makes DADataStatus 2, and also PIDataStatus 2 for
        ''' charge times of 600 seconds or more; a clean run turns a DADataStatus of 1 into 0 and
        ''' clears DALCStatus. At 120, a set flag makes PIDataStatus 2. Other counts only increment,
        ''' so a 60-second charge starting from 0 never reaches 120.
        ''' </summary>
        Private Sub SetStatusFlags(ByVal overRangeError As Boolean, ByVal zeroValueError As Boolean, ByVal chargeTime As Integer)
            data.TestsCompleted += 1
            Select Case data.TestsCompleted
                Case 6
                    If overRangeError Or zeroValueError Then
                        data.DADataStatus = 2
                    End If

                Case 12
                    If overRangeError Or zeroValueError Then
                        If chargeTime < 600 Then
                        Else
                            data.PIDataStatus = 2
                        End If
                        data.DADataStatus = 2

                    Else
                        If data.DADataStatus = 1 Then
                            data.DADataStatus = 0
                            data.DALCStatus = 0
                        End If
                    End If

                Case 120
                    If overRangeError Or zeroValueError Then
                        data.PIDataStatus = 2
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' The voltage is rounded to Integer with CInt before the check, and only a BelowRange
        ''' result counts as a trip.
        ''' </summary>
        Private Function LowLimitWasTriggered(ByVal voltage As Single, ByVal measuredResistance As Single, ByVal lowLimitResistance As Single) As Boolean
            If _limitChecker.CheckBufferedLowLimitShutOff(CInt(voltage), measuredResistance, lowLimitResistance) = RtgLowLimitShutOffCheck.BelowRange Then

                Return True
            Else
                Return False

            End If
        End Function

        ''' <summary>
        ''' The start code is 0 while no reading has been counted yet and 1 afterwards. When
        ''' UseContinuousRead is off nothing is read, so measuredResistance keeps its value and True
        ''' is returned.
        ''' </summary>
        Private Function MeasureResistance(ByRef measuredResistance As Single, ByVal testsCompleted As Integer, ByVal location As String, Optional ByVal isPractice As Boolean = False) As Boolean
            Dim startCode As Integer

            If MceRun.UseContinuousRead Then
                If testsCompleted = 0 Then
                    startCode = 0
                Else
                    startCode = 1
                End If

                Dim result As Integer = MceRun.ReadResistance(startCode, measuredResistance, location, isPractice)
                If Not (result = 1) Then
                    TestStartError(Translate("Unable To Read Resistance"))
                    result = internalNoDischarge(isPractice)
                    Return False
                End If
            End If

            If startCode = 4 Then
                data.PIMCENotRespond = True 'PI not allowed to run at this point
                internalNoDischarge(isPractice)
                Return False

            End If
            Return True
        End Function

        ''' <summary>
        ''' DA statuses change only if DADataStatus was non-zero. In auto test the resistance values
        ''' and their statuses become 5 only before the 12th reading; in manual mode they always do.
        ''' The PI statuses and LowLimitError are set in every case.
        ''' </summary>
        Private Sub EncounteredLowLimitException()
            If data.DADataStatus <> 0 Then
                data.DADataStatus = 5
                data.DALCStatus = 1
            End If

            If data.doAutoTest Then
                If data.TestsCompleted < 12 Then
                    data.Res = 5
                    data.ResDataStatus = 5
                    data.CorrRes = 5
                    data.CorrResDataStatus = 5
                End If
            Else
                SetMeasuredResistancesToTripped(17)
            End If
            data.PIDataStatus = 5
            data.PILCStatus = 1
            data.LowLimitError = True
        End Sub

        ''' <summary>
        ''' Used between power-up steps and on each practice pass; with PauseIsOn false those steps
        ''' run back to back.
        ''' </summary>
        Private Sub Pause()
            If data.PauseIsOn Then
                ClsUtil.pause(1000)
            End If
        End Sub

        ''' <summary>
        ''' The order is: open the port, choose the measuring function, ramp UISO to 0 before the
        ''' supply is switched on, then ramp to DefVolt1 and check tolerance. A step that fails has
        ''' already reported the error and closed the port before False comes back here.
        ''' </summary>
        Private Function InitializeTester(isPractice As Boolean) As Boolean
            statusUpdater.TestStatusUpdate(Translate("5KV Module - Resistance Lead 1 to Ground"))
            statusUpdater.TestStatusUpdate(Translate("Initializing HV Supply"))
            If Not TurnOnTesterHighVoltage(isPractice) Then Return False

            Pause()
            If Not SetMeasuringFunction(isPractice) Then Return False

            Pause()
            If Not SetUISOWithRamping(0, isPractice) Then Return False

            Pause()
            If Not TurnOnHighVoltagePowerSupply(isPractice) Then Return False

            statusUpdater.TestStatusUpdate(Translate("5KV Module Power Supply On"))
            Pause()
            If Not SetUISOWithRamping(data.DefVolt1, isPractice) Then Return False

            If Not RunHighVoltageToleranceCheck(data.DefVolt1, isPractice) Then Return False

            Return True
        End Function

        Private Function TurnOnHighVoltagePowerSupply(Optional ByVal isPractice As Boolean = False) As Boolean

            Dim result As Integer = MceRun.SetHVPowerSupplyOn(data.Location, isPractice)

            If (result <> 1) Then
                TestStartError(Translate("Unable To Supply Voltage"))
                result = internalNoDischarge(isPractice)
                Return False
            End If

            Return True
        End Function

        Private Function SetMeasuringFunction(Optional ByVal isPractice As Boolean = False) As Boolean
            Dim result As Integer = MceRun.SetFunction("02", data.Location, isPractice)

            If (result <> 1) Then
                TestStartError(Translate("Unable To Set Measuring Function"))
                result = internalNoDischarge(isPractice)
                Return False
            End If

            Return True
        End Function

        Private Function TurnOnTesterHighVoltage(Optional ByVal isPractice As Boolean = False) As Boolean
            Dim result As Integer = MceRun.OpenHVCommport(1, data.Location, isPractice)

            If (result <> 1) Then
                TestStartError(Translate("Unable To Initiate Tester, Check Battery"))
                result = internalNoDischarge(data.isPractice)
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' In practice mode the tester is never called and success (1) is returned; otherwise the
        ''' tester's close result is passed back.
        ''' </summary>
        Private Function internalNoDischarge(Optional ByVal isPractice As Boolean = False) As Integer

            If Not isPractice Then
                Return MceRun.CloseHVCommport(data.Location, isPractice)
            Else
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Always reports that the supply is off, but watches the decay only when ResDataStatus is
        ''' 0 or 2; any other status returns False without the check. The decay check gets twice the
        ''' charge time, for example 120 for a 60-second charge, and passes only on a result of 1.
        ''' </summary>
        Private Function internalDischarge(ByVal chargeTime As Integer) As Boolean
            statusUpdater.TestStatusUpdate(Translate("HV supply turned off - Monitoring voltage decay"))
            If Not (data.ResDataStatus = 0 Or data.ResDataStatus = 2) Then Return False

            Dim result As Short = MceRun.DeEnergizedCheck(1, data.Location, chargeTime * 2, 0, , data.isPractice, False)
            If (result = 1) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Both resistance values are set to 5 and then copied into their data statuses, so all
        ''' four end at 5.
        ''' </summary>
        Private Sub SetMeasuredResistancesToTripped(ByVal cellRow As Integer)
            Const tripped = 5

            data.CorrRes = tripped
            data.Res = tripped

            data.CorrResDataStatus = data.CorrRes
            data.ResDataStatus = data.Res
        End Sub

        Private Function ResistanceLimitCheckPassed(ByVal resistance As Single) As Boolean
            Dim LowLimitFlag As RtgLowLimitShutOffCheck = -1

            If data.LowLimitEnabled Then
                LowLimitFlag = _limitChecker.CheckBufferedLowLimitShutOff(data.DefVolt1, resistance, data.DefLowLimResis)
            Else
                LowLimitFlag = _limitChecker.CheckBufferedLowLimitShutOff(data.DefVolt1, resistance, -1)
            End If

            If LowLimitFlag = RtgLowLimitShutOffCheck.BelowRange Then
                TestStartError(Translate("The test equipment resistance limit has been exceeded for the applied voltage. The test in progress will be terminated."))
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Because statusMessage is ByRef, a Nothing variable passed in gets the default text as
        ''' well. Each start error is followed by a decay check that passes 1 where
        ''' internalDischarge passes twice the charge time.
        ''' </summary>
        Private Sub TestStartError(Optional ByRef statusMessage As String = Nothing)
            If statusMessage Is Nothing Then
                statusMessage = Translate("Unable To Set Supply Voltage. Please Check MCE Connection")
            End If
            statusUpdater.TestStatusUpdate(statusMessage)
            MceRun.DeEnergizedCheck(1, data.Location, 1, 0, , data.isPractice)
        End Sub


    End Class


End Namespace

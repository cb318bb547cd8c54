' Drives data captures for motor test records through a hardware-capture object obtained once in
' the constructor, then reports the outcome to the operator. Each capture method follows the same
' path: look up the test definition for the record's test type, call the matching AC or DC capture
' routine (PowerType 1 or 2), store the integer result in the record's CaptureStatus, then show
' the returned message and return True or False depending on that status and the record's data
' quality. AutoCapture also derives rotor-evaluation samples from the demodulated capture through
' ExtractCurrentData.
Imports belmemex.util

Public Class ClsTest

    ''' <summary>
    ''' Passed to every EmaxDefinition.GetTestDef call below; nothing in this class assigns it.
    ''' </summary>
    Private _testName As String

    '------------ Local Variables ------------
    Private _onLineObj As Object
    ''' <summary>
    ''' Shared context whose Location is the base folder for the definition files each capture
    ''' method reads.
    ''' </summary>
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Every capture below goes through this one object, so it must exist before any capture method
    ''' is called.
    ''' </summary>
    Private _hardwareCapture As tester.IHardwareCapture
    '------------ End of Local Variables ------------

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
        ' Resolved once here and reused for the life of the instance.
        _hardwareCapture = EmaxInterface.GetHardwareCapture(_refs)
    End Sub

    ''' <summary>
    ''' On an OK status it returns True; on failure it returns False when run interactively
    ''' (IsScheduled = 0), True when scheduled, and False in either mode for Overloaded. Exceptions
    ''' are logged and passed on to the caller, not swallowed.
    ''' </summary>
    Function AutoCapture(ByVal EmaxTestdef(,) As String, ByVal carrierFreq As Integer, ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single, ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single, ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single, ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single, ByVal ATD As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal IsScheduled As Integer = 0, Optional ByVal PowerType As Short = 1) As Boolean
        Try

            Dim msg As String = ""
            Dim result As Integer
            AutoCapture = False

            Dim EmaxDef As New DataSet
            EmaxDef.ReadXml(IO.Path.Combine(_refs.Location, "Req", "EmaxDef.xml"))

            ' A record that has never been captured is treated as LOW quality before the capture
            ' runs, so the quality test below does not open a message box for it.
            If ATD.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.NoCaptureData Then
                ATD.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.LOW
            End If

            ' PowerType values other than 1 and 2 run no capture and leave result at zero, which
            ' is then read as a status below.
            If PowerType = 1 Then
                result = _hardwareCapture.CaptureAuto(EmaxTestdef, carrierFreq, PowerRawData, PowerSampFreq,
                                                  EccenRawData, EccenSampFreq, DemodRawData, DemodSampFreq,
                                                  RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact,
                                                  ATD.com, msg)
            ElseIf PowerType = 2 Then
                result = _hardwareCapture.CaptureDCAuto(EmaxTestdef, carrierFreq, PowerRawData, PowerSampFreq,
                                                  EccenRawData, EccenSampFreq, DemodRawData, DemodSampFreq,
                                                  RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact,
                                                  ATD.com, msg)
            End If

            ATD.CaptureStatus = CType(result, ZenroLin.belmemex.emax.eCaptureStatus)

            If result = ZenroLin.belmemex.emax.eCaptureStatus.OK Then

                ' The rotor-evaluation arrays are rebuilt from the demodulated data, so the
                ' RotEval values filled in by the capture call are overwritten here.
                ExtractCurrentData(carrierFreq, DemodRawData, DemodSampFreq, RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact)

                ' Comparison binds tighter than Not, so this reads as (quality is not LOW) And
                ' (not scheduled); on an OK capture the message is shown only for interactive runs
                ' with non-LOW quality.
                If Not ATD.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.LOW And IsScheduled = 0 Then
                    MessageBox.Show(msg, MultiLang.Translate("EMAX Auto Capture"),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                AutoCapture = True

            Else
                If IsScheduled = 0 Then
                    MessageBox.Show(msg, MultiLang.Translate("EMAX Auto Capture"),
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' A scheduled run reports success on a failed capture so it does not stop;
                    ' only Overloaded, checked next, still yields False.
                    AutoCapture = True
                End If

                If result = ZenroLin.belmemex.emax.eCaptureStatus.Overloaded Then
                    AutoCapture = False
                End If

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "auto capture error")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Downsamples the three-channel demodulated data into RotEvalRawData and sets RotEvalSampFreq
    ''' to the reduced rate. Samples are interleaved in triplets, one value per phase.
    ''' </summary>
    Private Sub ExtractCurrentData(ByRef LineFreq As Integer, ByRef DemodRawData() As Integer,
                                         ByRef DemodSampFreq As Single, ByRef RotEvalRawData() As Integer,
                                         ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long,
                                         ByRef RotEvalSampFreqFactor As Single)
        Dim DataSize As Long
        Dim SampSkip As Long
        Dim TempArr() As Integer
        Dim RotEvalSampQty As Long
        Dim Index1 As Int32
        Dim Index2 As Long

        Try
            'size of sampling data array
            DataSize = RotEvalSampNum * 6
            'find sample skipping factor
            SampSkip = CLng(DemodSampFreq / (RotEvalSampFreqFactor * LineFreq))
            'extract samples from dataacqData.DemodCurRaw($Cur&A, $Cur&B, $Cur&C)
            ReDim TempArr(DataSize - 1)
            ' Example: DemodSampFreq 10000, factor 2 and LineFreq 50 give SampSkip = CLng(10000 /
            ' 100) = 100; with RotEvalSampNum 4, DataSize is 24 and Index2 runs 0, 3, …, 21, so
            ' TempArr(3..5) takes DemodRawData(300..302), and TempArr(21..23) takes
            ' DemodRawData(2100..2102).
            For Index2 = 0 To DataSize - 1 Step 3
                TempArr(Index2) = DemodRawData(SampSkip * Index2)
                TempArr(Index2 + 1) = DemodRawData(SampSkip * Index2 + 1)
                TempArr(Index2 + 2) = DemodRawData(SampSkip * Index2 + 2)
            Next

            ReDim Preserve TempArr(DataSize - 1)
            ' Continuing the example, 10000 / 100 gives a rotor-evaluation rate of 100. CLng
            ' rounds, so the rate is exact only when the ratio above is a whole number.
            RotEvalSampFreq = DemodSampFreq / SampSkip
            RotEvalSampQty = RotEvalSampNum
            ReDim RotEvalRawData((RotEvalSampQty * 3) - 1)  'index starts with zero
            ' With Index1 fixed at 1 the copy below takes TempArr elements 0 up to RotEvalSampNum
            ' * 3 - 1 unchanged, the first half of TempArr; for RotEvalSampNum 4 that is
            ' TempArr(0..11).
            Index1 = 1
            For Index2 = 0 To UBound(RotEvalRawData) Step 3
                RotEvalRawData(Index2) = TempArr(Index1 * Index2)
                RotEvalRawData(Index2 + 1) = TempArr(Index1 * Index2 + 1)
                RotEvalRawData(Index2 + 2) = TempArr(Index1 * Index2 + 2)  'index starts with zero
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only on an OK status. It returns False when GetTestDef returns False, on a
    ''' failed status, and on any exception, which is logged and shown as an "Invalid Test Data" box
    ''' instead of being rethrown.
    ''' </summary>
    Function RotEvalCurrentCapture(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal PowerType As Short = 1) As Boolean
        Dim result As Integer
        Dim msg As String = ""
        Try
            Dim EmaxDef As New EmaxDefinition(_refs.Location)
            ' Sample count and frequency factor of the record's RotEval block go to the definition
            ' lookup, and the capture runs only when the lookup returns True.
            If EmaxDef.GetTestDef(atd.com.m_TestTypeId, atd.RotEval.SampNum, atd.RotEval.SampFreqFactor, _testName) Then

                If PowerType = 1 Then
                    result = _hardwareCapture.CaptureRotorEval(atd.RotEval, atd.com, msg)
                ElseIf PowerType = 2 Then
                    result = _hardwareCapture.CaptureDCCurrentAnalysis(atd.RotEval, atd.com, msg)
                End If

                atd.CaptureStatus = CType(result, ZenroLin.belmemex.emax.eCaptureStatus)

                If result = ZenroLin.belmemex.emax.eCaptureStatus.OK Then
                    ' On an OK capture, HIGH quality still shows the message with the error icon
                    ' for AC captures; DC captures (PowerType 2) show nothing on success.
                    If (atd.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.HIGH) And Not (PowerType = 2) Then
                        MessageBox.Show(msg, MultiLang.Translate("Capture"),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    RotEvalCurrentCapture = True
                Else
                    MessageBox.Show(msg, MultiLang.Translate("Capture"),
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    RotEvalCurrentCapture = False
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Invalid Test Data"))
        End Try
    End Function

    ''' <summary>
    ''' Eccentricity capture has a single hardware routine and no PowerType choice; otherwise it
    ''' follows the same lookup, capture, status and message steps as the other capture methods.
    ''' </summary>
    Public Function EccenCurrentCapture(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData) As Boolean
        Dim result As Integer
        Dim msg As String = ""
        Try

            Dim EmaxDef As New EmaxDefinition(_refs.Location)
            ' A False lookup skips the capture and leaves the function at its default result,
            ' False, with no message.
            If EmaxDef.GetTestDef(atd.com.m_TestTypeId, atd.eccen.SampNum, atd.eccen.SampFreqFactor, _testName) Then
                result = _hardwareCapture.CaptureEccentricity(atd.eccen, atd.com, msg)
                atd.CaptureStatus = CType(result, ZenroLin.belmemex.emax.eCaptureStatus)

                If result = ZenroLin.belmemex.emax.eCaptureStatus.OK Then
                    ' Unlike the power and rotor captures, the HIGH-quality message here is shown
                    ' with no AC/DC condition.
                    If atd.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.HIGH Then
                        MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    EccenCurrentCapture = True
                Else
                    MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    EccenCurrentCapture = False
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Invalid Test Data"))
        End Try

    End Function

    ''' <summary>
    ''' Writes the record's power settings to the debug log before capturing, so a failed capture
    ''' can be compared against the values it started with. Returns True only on an OK status;
    ''' exceptions are logged and reported, not rethrown.
    ''' </summary>
    Public Function PowerCapture(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal PowerType As Short = 1) As Boolean
        Dim result As Integer
        Dim msg As String = ""
        Dim EmaxDef As EmaxDefinition

        Try
            Debug.WriteLine("")
            Debug.WriteLine(String.Format("======== Power Test ATD before test ({0}) ========", Date.Now))
            With atd.power
                Debug.WriteLine(String.Format("Current_OffSet: {0}", .Current_OffSet))
                Debug.WriteLine(String.Format("CurrentScaleFactorA: {0}", .CurrentScaleFactorA))
                Debug.WriteLine(String.Format("CurrentScaleFactorB: {0}", .CurrentScaleFactorB))
                Debug.WriteLine(String.Format("CurrentScaleFactorC: {0}", .CurrentScaleFactorC))
                Debug.WriteLine(String.Format("CurrentTransformer: {0}", .CurrentTransformer))
                Debug.WriteLine(String.Format("DifferentialCurrent: {0}", .DifferentialCurrent))
                Debug.WriteLine(String.Format("EstimatedSpeed: {0}", .EstimatedSpeed))
                Debug.WriteLine(String.Format("EstimatedTorque: {0}", .EstimatedTorque))
                Debug.WriteLine(String.Format("Instant: {0}", .Instant))
                Debug.WriteLine(String.Format("MissingCurrents: {0}", .MissingCurrents))
                Debug.WriteLine(String.Format("PercentFullLoadAmp: {0}", .PercentFullLoadAmp))
                Debug.WriteLine(String.Format("PercentFullLoadHP: {0}", .PercentFullLoadHP))
                Debug.WriteLine(String.Format("PhaseAngle: {0}", .PhaseAngle))
                Debug.WriteLine(String.Format("PhaseConfiguration: {0}", .PhaseConfiguration))
                Debug.WriteLine(String.Format("PhaseRotationSeq: {0}", .PhaseRotationSeq))
                Debug.WriteLine(String.Format("PotentialTransformer: {0}", .PotentialTransformer))
                Debug.WriteLine(String.Format("ProbeSetting: {0}", .ProbeSetting))
                Debug.WriteLine(String.Format("SampFreq: {0}", .SampFreq))
                Debug.WriteLine(String.Format("SampFreqFactor: {0}", .SampFreqFactor))
                Debug.WriteLine(String.Format("SampNum: {0}", .SampNum))
                Debug.WriteLine(String.Format("Voltage_OffSet: {0}", .Voltage_OffSet))
                Debug.WriteLine(String.Format("VoltageScaleFactorA: {0}", .VoltageScaleFactorA))
                Debug.WriteLine(String.Format("VoltageScaleFactorB: {0}", .VoltageScaleFactorB))
                Debug.WriteLine(String.Format("VoltageScaleFactorC: {0}", .VoltageScaleFactorC))

                ' Also logged, though it is taken from the common block and not the power block.
                Debug.WriteLine(String.Format("Using MTAP PTs: {0}", atd.com.m_UsingMtapPT))
            End With

            Debug.WriteLine("")

            EmaxDef = New EmaxDefinition(_refs.Location)
            ' Sample count and frequency factor of the record's power block are passed to the
            ' definition lookup; the capture runs only when it returns True.
            If EmaxDef.GetTestDef(atd.com.m_TestTypeId, atd.power.SampNum, atd.power.SampFreqFactor, _testName) Then
                If PowerType = 1 Then
                    result = _hardwareCapture.CapturePower(atd.power, atd.com, msg)

                ElseIf PowerType = 2 Then
                    result = _hardwareCapture.CaptureDCPower(atd.power, atd.com, msg)
                End If

                atd.CaptureStatus = CType(result, ZenroLin.belmemex.emax.eCaptureStatus)

                If result = ZenroLin.belmemex.emax.eCaptureStatus.OK Then
                    If (atd.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.HIGH) And Not (PowerType = 2) Then
                        MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    PowerCapture = True
                Else

                    ' This exact message text from the capture routine is replaced with a prompt
                    ' to check the DAQ card configuration; any other failure text is shown as
                    ' returned.
                    If msg = "100 Application-defined or object-defined error" Then
                        MessageBox.Show(MultiLang.Translate("Please Check DAQ Card Configuration."), MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    PowerCapture = False
                End If

            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Invalid Test Data"))
        End Try
    End Function

    ''' <summary>
    ''' PowerType is accepted but not used; only CaptureDemod is called. Exceptions are logged and
    ''' shown as "Invalid Test Data", and the function then returns False.
    ''' </summary>
    Function DemodCapture(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal PowerType As Short = 1) As Boolean

        Dim result As Integer
        Dim msg As String = ""
        Dim EmaxDef As EmaxDefinition

        Try

            EmaxDef = New EmaxDefinition(_refs.Location)
            If EmaxDef.GetTestDef(atd.com.m_TestTypeId, atd.demod.SampNum, atd.demod.SampFreqFactor, _testName) Then
                result = _hardwareCapture.CaptureDemod(atd.demod, atd.com, msg)

                atd.CaptureStatus = CType(result, ZenroLin.belmemex.emax.eCaptureStatus)


                ' True is set only for an OK status with LOW quality. An OK status at any other
                ' quality leaves the default False, so with HIGH quality the caller gets False
                ' after the message below.
                If (result = ZenroLin.belmemex.emax.eCaptureStatus.OK) And (atd.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.LOW) Then
                    DemodCapture = True
                End If


                If result = ZenroLin.belmemex.emax.eCaptureStatus.OK Then

                    If atd.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.HIGH Then
                        MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    DemodCapture = False
                    ' Exit Function keeps the explicit False; it has the same effect as falling
                    ' through to the end.
                    Exit Function
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Invalid Test Data"))
        End Try
    End Function

    ''' <summary>
    ''' Loads inrush calibration values into the record and works out a current calibration value
    ''' before the definition lookup, then captures with that value. Any failure to load calibration
    ''' returns False at once with no message.
    ''' </summary>
    Public Function InRushCapture(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal PowerType As Short = 1) As Boolean
        Dim result As Integer
        Try
            Dim THCalVal As New calibration.CalibrationValues(_refs)
            If Not THCalVal.LoadInrushCalValuesIntoATD(True, atd.inrush, atd.com) Then
                InRushCapture = False
                Exit Function
            End If

            Dim Inrush As New calculations.InRush(_refs, atd)
            ' Channel-based calibration value handed to the capture routine; it is computed after
            ' the calibration load above, which supplies the record's inrush values.
            Dim CalVa As Single = Inrush.GetCurrentCalValueBasedOnChannel(atd)
            Dim EmaxDef As New EmaxDefinition(_refs.Location)


            If EmaxDef.GetTestDef(atd.com.m_TestTypeId, atd.inrush.SampNum, atd.inrush.SampFreqFactor, _testName) Then

                ' The sample count returned by the lookup is replaced by CaptureLength times
                ' CarrierFreq; for example, 2 and 60 give 120 samples.
                atd.inrush.SampNum = atd.inrush.CaptureLength * atd.inrush.CarrierFreq

                Dim msg As String = ""
                If PowerType = 1 Then
                    result = _hardwareCapture.CaptureInrush(atd.inrush, atd.com, CalVa, msg)
                ElseIf PowerType = 2 Then
                    result = _hardwareCapture.CaptureDCInrush(atd.inrush, atd.com, CalVa, msg)
                End If

                atd.CaptureStatus = CType(result, ZenroLin.belmemex.emax.eCaptureStatus)

                If result = ZenroLin.belmemex.emax.eCaptureStatus.OK Then

                    ' Here an OK capture with HIGH quality on AC returns False, unlike the power
                    ' and rotor captures, which return True for that case.
                    If (atd.com.m_TestDataQuality = ZenroLin.belmemex.emax.eDataQuality.HIGH) And Not (PowerType = 2) Then
                        MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                        InRushCapture = False
                    Else
                        InRushCapture = True
                    End If
                Else
                    MessageBox.Show(msg, MultiLang.TranslateFormat("{0} Capture", atd.com.m_TestName),
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    InRushCapture = False
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")

            ' A ProbeSetting of -1 makes the error report "No Probe Selected" in place of the
            ' generic "Invalid Test Data" text.
            If atd.inrush.ProbeSetting = -1 Then
                MessageBox.Show(MultiLang.Translate("No Probe Selected"))
            Else
                MessageBox.Show(MultiLang.Translate("Invalid Test Data"))
            End If
        End Try
    End Function

End Class

' Runs each hardware capture by handing it to the "EmaxRun" component that the shared
' ReferenceObjects supplies. Every capture method follows the same steps. It starts from a default
' board type and, outside practice mode, replaces it with the value read by getEmaxBoardType. It
' sets that board type on the component, calls one capture routine with the test's sampling
' fields, and casts the returned integer to eCaptureStatus. AC and DC variants differ only by a
' trailing mode value of 1 or 2. If the board-type lookup fails, the method leaves early and
' returns the default eCaptureStatus value, zero.
Option Explicit On

Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports System.Math
Namespace tester

    Public Class PseriesHardwareCapture
        Implements IHardwareCapture
        ''' <summary>
        ''' Shared context given at construction. Each capture reads ActiveSelection, Location and
        ''' the component lookup from it at call time, so selection changes made after construction
        ''' still apply.
        ''' </summary>
        Private _refs As ReferenceObjects
        Public Sub New(ByRef references As ReferenceObjects)
            _refs = references
        End Sub

#Region "Individual tests"
        ''' <summary>
        ''' Rotor evaluation captures current with the last argument set to 1.
        ''' CaptureDCCurrentAnalysis makes the same call with 2. The two skipped arguments leave the
        ''' component's optional parameters at their defaults.
        ''' </summary>
        Public Function CaptureRotorEval(ByRef rotEvalAtd As ActiveTestData.clsRotorEvaluation, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureRotorEval
            ' This default is what reaches the component whenever isPractice is nonzero, because
            ' the lookup below is skipped.
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                ' getEmaxBoardType has already shown the error to the user, so this exit only
                ' needs to stop the capture before the component is touched.
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                ' The board type must be set before the capture call, because the capture call
                ' does not take it as an argument.
                .SetBoardType = BoardType
                Dim retVal As Integer = .CaptureCurrent(rotEvalAtd.SampNum, rotEvalAtd.CarrierFreq, rotEvalAtd.SampFreqFactor, rotEvalAtd.rawData, rotEvalAtd.SampFreq, commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice, , , 1)
                Return CType(retVal, eCaptureStatus)
            End With
        End Function

        ''' <summary>
        ''' Same path as CaptureRotorEval and also fills a clsRotorEvaluation, but passes 2 as the
        ''' final argument.
        ''' </summary>
        Public Function CaptureDCCurrentAnalysis(ByRef rotEvalAtd As ActiveTestData.clsRotorEvaluation, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCCurrentAnalysis
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                Dim retVal As Integer = .CaptureCurrent(rotEvalAtd.SampNum, rotEvalAtd.CarrierFreq, rotEvalAtd.SampFreqFactor, rotEvalAtd.rawData, rotEvalAtd.SampFreq, commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice, , , 2)
                Return CType(retVal, eCaptureStatus)
            End With
        End Function
        ''' <summary>
        ''' Reads the board type from the first row of the "emax" table in the application security
        ''' DataSet. A missing table, an empty table, or a value CInt cannot convert raises an
        ''' exception. That exception is caught, a translated error is shown, and False is returned.
        ''' In that case BoardType keeps whatever value the caller passed in.
        ''' </summary>
        Public Function getEmaxBoardType(ByRef dsAppSecurity As DataSet, ByRef BoardType As Integer) As Boolean
            Dim success As Boolean = False
            Try
                Dim rows() As System.Data.DataRow
                ' Select() with no filter returns every row, but only the first row is used. Extra
                ' rows are ignored.
                rows = dsAppSecurity.Tables("emax").Select()
                BoardType = CInt(rows(0)("BoardType"))
                success = True
            Catch ex As Exception
                ' The user is told here, so callers only check the Boolean and do not report
                ' anything themselves.
                InformUser.ProgramError(MultiLang.Translate("Invalid CD Key EMAX Info"), MultiLang.Translate("EMAX Calibration"))
                success = False
            End Try
            Return success

        End Function
        ''' <summary>
        ''' Eccentricity passes none of the three trailing optional arguments, so the component uses
        ''' its defaults for all of them. Unlike the current and power captures, no mode value of 1
        ''' or 2 is given.
        ''' </summary>
        Public Function CaptureEccentricity(ByRef eccenAtd As ActiveTestData.clsEccentricity, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureEccentricity
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                Dim retVal As Integer = .CaptureCurrent(eccenAtd.SampNum, eccenAtd.CarrierFreq, eccenAtd.SampFreqFactor, eccenAtd.rawData, eccenAtd.SampFreq, commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice)
                Return CType(retVal, eCaptureStatus)
            End With
        End Function

        ''' <summary>
        ''' AC power capture: it calls the component's CapturePower with mode 1, after skipping two
        ''' optional arguments.
        ''' </summary>
        Public Function CapturePower(ByRef powerAtd As ActiveTestData.clsPower, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CapturePower
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                Dim retVal As Integer = .CapturePower(powerAtd.SampNum, powerAtd.CarrierFreq, powerAtd.SampFreqFactor, powerAtd.RawData, powerAtd.SampFreq, commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice, , , 1)
                Return CType(retVal, eCaptureStatus)
            End With
        End Function


        ''' <summary>
        ''' DC power capture: identical to CapturePower except that the final argument is 2.
        ''' </summary>
        Public Function CaptureDCPower(ByRef powerAtd As ActiveTestData.clsPower, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCPower
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If


            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                Dim retVal As Integer = .CapturePower(powerAtd.SampNum, powerAtd.CarrierFreq, powerAtd.SampFreqFactor, powerAtd.RawData, powerAtd.SampFreq, commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice, , , 2)
                Return CType(retVal, eCaptureStatus)
            End With
        End Function

        ''' <summary>
        ''' Demodulation passes the mode value 1 directly after isPractice, with no skipped optional
        ''' arguments. This class has no DC demodulation counterpart.
        ''' </summary>
        Public Function CaptureDemod(ByRef demodAtd As ActiveTestData.clsDemodulation, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDemod
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                Dim retVal As Integer = .CaptureDemod(demodAtd.SampNum, demodAtd.CarrierFreq, demodAtd.SampFreqFactor, demodAtd.rawData, demodAtd.SampFreq, commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice, 1)
                Return CType(retVal, eCaptureStatus)
            End With

        End Function

        ''' <summary>
        ''' AC inrush entry point: it forwards to the five-argument overload with powerType 1S.
        ''' </summary>
        Public Function CaptureInrush(ByRef inrushAtd As ActiveTestData.clsInRushStartUp, ByRef commonATD As ActiveTestData.clsCommon, ByVal CalValue As Single, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureInrush
            Return CaptureInrush(inrushAtd, commonATD, CalValue, message, 1S)
        End Function

        ''' <summary>
        ''' DC inrush entry point: it forwards to the same overload with powerType 2S.
        ''' </summary>
        Public Function CaptureDCInrush(ByRef inrushAtd As ActiveTestData.clsInRushStartUp, ByRef commonATD As ActiveTestData.clsCommon, ByVal CalValue As Single, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCInrush
            Return CaptureInrush(inrushAtd, commonATD, CalValue, message, 2S)
        End Function

        ''' <summary>
        ''' Shared inrush capture for both power types. Only this path passes trigger settings, the
        ''' caller's calibration value and the current transformer to the component.
        ''' </summary>
        Public Function CaptureInrush(ByRef inrushAtd As ActiveTestData.clsInRushStartUp, ByRef commonATD As ActiveTestData.clsCommon, ByVal CalValue As Single, ByRef message As String, powerType As Short) As eCaptureStatus
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                ' Converts the zero-based channel to the one-based area the component takes. For
                ' example, Channel 0 gives Area 1 and Channel 2 gives Area 3.
                Dim Area As Short = CShort(inrushAtd.Channel + 1)
                ' The trigger type, trigger current, pre-trigger length index and CalValue go to
                ' the component unchanged. powerType is the final argument, after message,
                ' location and the practice flag.
                Dim ret As Integer = .CaptureInRush(inrushAtd.SampNum, inrushAtd.CarrierFreq, inrushAtd.SampFreqFactor, inrushAtd.RawData,
                                                    inrushAtd.SampFreq, commonATD.m_TestDataQuality, Area, inrushAtd.TriggerType,
                                                    inrushAtd.TriggerCurrent, CalValue, inrushAtd.CurrentTransformer, inrushAtd.PreTriggerLengthIndex,
                                                    message, _refs.Location, _refs.ActiveSelection.isPractice, powerType)
                Return CType(ret, eCaptureStatus)
            End With
        End Function

#End Region

#Region "Full Test by Defintion"
        ''' <summary>
        ''' AC full test driven by a test definition grid. It forwards every argument to the private
        ''' overload with powerType 1S.
        ''' </summary>
        Public Function CaptureAuto(ByVal EmaxTestdef(,) As String, carrierFreq As Integer,
                                    ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single,
                                    ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single,
                                    ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single,
                                    ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single,
                                    ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                                    ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureAuto
            Return CaptureAuto(EmaxTestdef, carrierFreq, PowerRawData, PowerSampFreq, EccenRawData, EccenSampFreq, DemodRawData,
                               DemodSampFreq, RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact, commonATD, message,
                                        1S)
        End Function

        ''' <summary>
        ''' Shared multi-test capture for the AC and DC entry points. One CaptureMultiTest call
        ''' receives the definition grid, the carrier frequency and the power, eccentricity and
        ''' demodulation buffers with their sample frequencies. The overload is private so that
        ''' callers only reach it through CaptureAuto or CaptureDCAuto, which fix powerType.
        ''' </summary>
        Private Function CaptureAuto(ByVal EmaxTestdef(,) As String, carrierFreq As Integer,
                                    ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single,
                                    ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single,
                                    ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single,
                                    ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single,
                                    ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                                    ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String,
                                    powerType As Short) As eCaptureStatus
            Dim BoardType As Integer = 214
            If _refs.ActiveSelection.isPractice = 0 Then
                If getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType) = False Then Exit Function
            End If

            With _refs.GetComponentRef("EmaxRun")
                .SetBoardType = BoardType
                ' Only the power, eccentricity and demodulation buffers and frequencies are passed
                ' here. powerType comes last, after the practice flag, in the same position as in
                ' the inrush call.
                Dim retVal As Integer = .CaptureMultiTest(EmaxTestdef, carrierFreq,
                                                          PowerRawData, PowerSampFreq,
                                                          EccenRawData, EccenSampFreq,
                                                          DemodRawData, DemodSampFreq,
                                                          commonATD.m_TestDataQuality, message, _refs.Location, _refs.ActiveSelection.isPractice,
                                                          powerType)
                ' The component's integer result is cast straight to the enum, so the component's
                ' return codes must match eCaptureStatus values.
                Return CType(retVal, eCaptureStatus)
            End With
        End Function
        ''' <summary>
        ''' DC full test: same arguments as CaptureAuto, but it calls the private overload with
        ''' powerType 2S.
        ''' </summary>
        Public Function CaptureDCAuto(ByVal EmaxTestdef(,) As String, carrierFreq As Integer,
                                    ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single,
                                    ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single,
                                    ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single,
                                    ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single,
                                    ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                                    ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCAuto
            Return CaptureAuto(EmaxTestdef, carrierFreq, PowerRawData, PowerSampFreq, EccenRawData, EccenSampFreq, DemodRawData,
                               DemodSampFreq, RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact, commonATD, message,
                                        2S)
        End Function
#End Region

    End Class

End Namespace

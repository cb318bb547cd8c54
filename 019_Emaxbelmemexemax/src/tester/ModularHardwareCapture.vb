' Runs each kind of hardware capture (rotor evaluation AC/DC, eccentricity, power, demodulation,
' in-rush and multi-test auto) through a late-bound driver object for the IHardwareCapture
' interface. Every path first pushes the hybrid flag into the driver, and most also push the
' wye-connection flag and a TestTypeID. The driver's capture method is then called with fields of
' the active-test-data objects, so the driver fills raw samples and sampling values in place. All
' paths except the modular power one try up to three times until the driver reports success or
' cancel, and most swap the 16-bit sample array for a 32-bit one on success.
Imports Emax.belmemex.emax.tester
Imports System.Windows.Forms
Imports Emax.belmemex
Imports System.Data
Imports Emax.belmemex.app
Imports System.Xml
Imports Emax.belmemex.db
Imports Newtonsoft.Json
Imports belmemex.util

Namespace tester
Partial Public Class ModularHardwareCapture
    Implements IHardwareCapture

    ''' <summary>
    ''' Shared context for every capture: install location, the active selection (practice flag and
    ''' component tables) and, for the modular power path, the owner window.
    ''' </summary>
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Typed as Object, so every driver property and method used here is resolved at run time by
    ''' name and argument count. A misspelt member fails only when that line runs. Driver settings
    ''' (Hybrid, WyeConnection, TestTypeID, SerialNumber) persist on this object between captures.
    ''' </summary>
    Private _onlineObj As Object
    ''' <summary>
    ''' Only stores the two references. ByRef has no effect beyond that, because neither parameter
    ''' is reassigned.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects, ByRef engOnline As Object)
        _refs = references
        _onlineObj = engOnline
    End Sub

    Public Function CaptureDCCurrentAnalysis(ByRef rotEvalAtd As ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCCurrentAnalysis
        ' The driver's flags are set before the capture call because the driver reads them during
        ' that call. Values left from an earlier test would otherwise apply.
        SetDriverHybridProperty()
        SetDriverWyeConnectionProperty(commonATD)
        _onlineObj.TestTypeID = BelmemexTestTypes.RotorEvaluationDC

        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True
        Dim statusValue As Integer
        Dim retryCount As Integer

        Debug.WriteLine($"Using MTAP PT: {_onlineObj.UsingMTapPT}")

        ' A status other than success or cancel counts as a failed attempt and triggers another
        ' try. After the third failed attempt the loop ends and that last status is returned.
        For retryCount = 1 To 3
            statusValue = _onlineObj.CaptureCurrent(
                rotEvalAtd.SampNum, rotEvalAtd.CarrierFreq, rotEvalAtd.SampFreqFactor,
                rotEvalAtd.rawData, rotEvalAtd.SampFreq, commonATD.m_TestDataQuality,
                message, _refs.location, _refs.ActiveSelection.isPractice, MultiCapture, IsProgressOn, 2, "DC Current Analysis")

            ' Success and cancel share one branch so that either ends the retry loop. Cancel
            ' returns at once and leaves rawData exactly as the driver left it.
            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                If (statusValue = BelmemexHardwareCaptureStatus.CancleCapture) Then
                    Return statusValue
                End If
                ' The driver hands back Short samples. Each one is converted (late-bound through a
                ' string and a Double) into an Integer of the same value, and the new array
                ' replaces rawData on the test-data object.
                Dim i32Bit() As Integer = Array.ConvertAll(Of Short, Integer)(rotEvalAtd.rawData, Function(a) Double.Parse(a))
                rotEvalAtd.rawData = i32Bit
                Exit For
            End If
        Next
        Return statusValue
    End Function

    Public Function CaptureRotorEval(ByRef rotEvalAtd As ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureRotorEval
        SetDriverHybridProperty()
        SetDriverWyeConnectionProperty(commonATD)
        ' This method matches CaptureDCCurrentAnalysis except for the AC test type, power data set
        ' 1 and the progress caption.
        _onlineObj.TestTypeID = BelmemexTestTypes.RotorEvaluationAC

        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True
        Dim statusValue As Integer
        Dim retryCount As Integer

        Debug.WriteLine($"Using MTAP PT: {_onlineObj.UsingMTapPT}")

        For retryCount = 1 To 3
            statusValue = _onlineObj.CaptureCurrent(
                rotEvalAtd.SampNum, rotEvalAtd.CarrierFreq, rotEvalAtd.SampFreqFactor,
                rotEvalAtd.rawData, rotEvalAtd.SampFreq, commonATD.m_TestDataQuality,
                message, _refs.location, _refs.ActiveSelection.isPractice, MultiCapture, IsProgressOn, 1, "Rotor Evaluation")

            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                If (statusValue = BelmemexHardwareCaptureStatus.CancleCapture) Then
                    Return statusValue
                End If
                Dim i32Bit() As Integer = Array.ConvertAll(Of Short, Integer)(rotEvalAtd.rawData, Function(a) Double.Parse(a))
                rotEvalAtd.rawData = i32Bit
                Exit For
            End If
        Next
        Return statusValue
    End Function

    Private Sub SetDriverHybridProperty()
        ''  Sets the Hybrid Switch Property in the eMaxSeries BelmemexEmaxCtl_ctl Driver
        If _refs.ActiveSelection.TechComponent.Tables("emax").Rows(0).Item("Hybrid") = 1 Then
            _onlineObj.Hybrid = True
        Else
            _onlineObj.Hybrid = False
        End If
    End Sub

    ''' <summary>
    ''' Public so callers can set the wye flag outside a capture. Several capture methods call it
    ''' before talking to the driver.
    ''' </summary>
    Public Sub SetDriverWyeConnectionProperty(ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon)
        ' When the release status for this location is False, the wye flag comes from the test
        ' data. Otherwise it is forced to True, whatever commonATD holds.
        If EmaxConfiguration.GetReleaseStatus(_refs.location) = False Then
            _onlineObj.WyeConnection = commonATD.WyeConnection
        Else
            _onlineObj.WyeConnection = True '' Updates for New EMAX Systems
        End If
        Debug.WriteLine($"Online.WyeConnection is now set to: {_onlineObj.wyeConnection}")
    End Sub

    Public Function CaptureEccentricity(ByRef eccenAtd As ZenroLin.belmemex.emax.ActiveTestData.clsEccentricity, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureEccentricity
        Dim i32Bit() As Integer

        SetDriverHybridProperty()
        SetDriverWyeConnectionProperty(commonATD)

        _onlineObj.TestTypeID = BelmemexTestTypes.Eccentricity

        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True
        ' The same power data set value 1 is passed as the literal in the rotor evaluation AC
        ' capture.
        Dim PowerDataSet As Short = 1
        Dim RetryCntr As Integer
        Dim statusValue As Integer

        Debug.WriteLine($"Using MTAP PT: {_onlineObj.UsingMTapPT}")

        For RetryCntr = 1 To 3
            statusValue = _onlineObj.CaptureCurrent(
                eccenAtd.SampNum, eccenAtd.CarrierFreq, eccenAtd.SampFreqFactor,
                eccenAtd.rawData, eccenAtd.SampFreq, commonATD.m_TestDataQuality,
                message, _refs.location, _refs.ActiveSelection.isPractice, MultiCapture, IsProgressOn, PowerDataSet, "Eccentricity")

            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                If (statusValue = BelmemexHardwareCaptureStatus.CancleCapture) Then
                    Return statusValue
                End If
                i32Bit = Array.ConvertAll(Of Short, Integer)(eccenAtd.rawData, Function(a) Double.Parse(a))
                eccenAtd.rawData = i32Bit
                Exit For
            End If
        Next
        Return statusValue
    End Function

    Public Function CapturePower(ByRef powerAtd As ZenroLin.belmemex.emax.ActiveTestData.clsPower, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CapturePower
        ' The wye flag is not set here. The modular branch sets it itself, but the pre-modular
        ' branch uses whatever value the driver still holds from an earlier call.
        SetDriverHybridProperty()
        _onlineObj.TestTypeID = BelmemexTestTypes.Power

        ' The hardware capabilities decide between the single-attempt modular capture (with its
        ' review form) and the three-attempt pre-modular capture. Power type 1 marks AC.
        Dim hwc = EmaxInterface.GetHadwareCapabilities()
        If hwc.IsModularSeries() Then
            Return RunPowerCaptureMSeries(powerAtd, commonATD, 1, message) 'This is for M-Series 
        Else
            Return RunPowerCapturePreMseries(powerAtd, commonATD, 1, message) 'This is for Pre-M-Series
        End If
    End Function

    Private Function RunPowerCapturePreMseries(ByRef powerATD As ZenroLin.belmemex.emax.ActiveTestData.clsPower, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, powerType As Short, ByRef message As String) As eCaptureStatus
        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True
        Dim RetryCntr As Integer
        Dim statusValue As eCaptureStatus

        DisplayDebugInfo(powerATD, MultiCapture, IsProgressOn, powerType)
        ' Unlike the current captures, a success here leaves RawData as the driver returned it,
        ' with no 32-bit conversion.
        For RetryCntr = 1 To 3
            statusValue = _onlineObj.CapturePower(
            powerATD.SampNum, powerATD.CarrierFreq, powerATD.SampFreqFactor,
            powerATD.RawData, powerATD.SampFreq, commonATD.m_TestDataQuality,
            message, _refs.location, _refs.ActiveSelection.isPractice, MultiCapture, IsProgressOn, powerType, "Power")

            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                Exit For
            End If
        Next
        Return statusValue
    End Function

    Private Function RunPowerCaptureMSeries(ByRef powerATD As ZenroLin.belmemex.emax.ActiveTestData.clsPower, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef powerType As Short, ByRef message As String) As eCaptureStatus
        '' Updates for New EMAX Systems
        Dim pwrText = "Power"
        ' Power type 2 only changes the caption. Any other value keeps "Power".
        If powerType = 2 Then pwrText = "DC Power"

        ' counter stays 0, so the log form is always titled "PowerData0".
        Dim counter As Integer = 0
        Dim statusValue As eCaptureStatus
        'in case previous test left it set and fails.
        SetDriverWyeConnectionProperty(commonATD)
        ' SerialNumber is cleared on the driver before each modular power capture.
        _onlineObj.SerialNumber = ""
        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True

        DisplayDebugInfo(powerATD, MultiCapture, IsProgressOn, powerType)

        Debug.WriteLine($"Using MTAP PT: {_onlineObj.UsingMTapPT}")
        ' This path makes a single attempt with no retry, and it also passes the owner window from
        ' the references to the driver.
        statusValue = _onlineObj.CapturePower(
            powerATD.SampNum, powerATD.CarrierFreq, powerATD.SampFreqFactor,
            powerATD.RawData, powerATD.SampFreq, commonATD.m_TestDataQuality,
            message, _refs.location, _refs.ActiveSelection.isPractice, MultiCapture, IsProgressOn, powerType, pwrText, _refs.ui)

        ' Only a success is reviewed. Every other status, cancel included, is returned unchanged.
        If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Then
            Dim rawData32 = Array.ConvertAll(Of Short, Integer)(powerATD.RawData, Function(a) Double.Parse(a))
            powerATD.RawData = rawData32

            ' The converted samples are shown modally over the owner window. The form's Message
            ' replaces the driver's message even when the user accepts.
            Dim f As New LogDataForm(_onlineObj, $"PowerData{counter.ToString}", powerATD.SampNum, powerType, _refs.ActiveSelection.isPractice, powerATD.RawData)
            f.ShowDialog(_refs.ui)
            message = f.Message
            ' Closing the form with Cancel turns a successful capture into a cancel, although the
            ' converted samples stay on powerATD.
            If f.DialogResult = Windows.Forms.DialogResult.Cancel Then
                statusValue = eCaptureStatus.CancelCapture
            End If
            f.Dispose()
        End If

        Return statusValue
    End Function

    Private Sub DisplayDebugInfo(ByRef powerATD As ZenroLin.belmemex.emax.ActiveTestData.clsPower, MultiCapture As Boolean, isProgressOn As Boolean, powerType As Short)
        ' The driver property is read late-bound and may throw, so any failure here is reported
        ' and swallowed, and the capture goes on.
        Try
            Dim dbg As String = ""
            dbg += "Power Test" + Environment.NewLine
            dbg += "Online.WyeConnection: " & _onlineObj.WyeConnection.ToString + Environment.NewLine
            dbg += $"atd.power.CarrierFreq: {powerATD.CarrierFreq}" + Environment.NewLine
            dbg += $"atd.power.SampFreqFactor: {powerATD.SampFreqFactor}" + Environment.NewLine
            dbg += $"atd.power.SampFreq: {powerATD.SampFreq}" + Environment.NewLine
            dbg += $"_refs.activeselection.isPractice: {_refs.ActiveSelection.isPractice}" + Environment.NewLine
            dbg += $"MultiCapture: {MultiCapture}" + Environment.NewLine
            dbg += $"IsProgressOn: {isProgressOn}" + Environment.NewLine
            ' The label records the codes used throughout this file: 1 for AC and 2 for DC.
            dbg += $"PowerType (AC = 1, DC = 2): {powerType}" + Environment.NewLine
            Debug.WriteLine(dbg)
        Catch ex As Exception
            Debug.DisplayError(ex, "Error when attempting to display the atd information")
        End Try
    End Sub

    Public Function CaptureDCPower(ByRef powerAtd As ZenroLin.belmemex.emax.ActiveTestData.clsPower, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCPower

        SetDriverHybridProperty()
        ' This method matches CapturePower except for the DC test type and power type 2, which
        ' both capture branches receive.
        _onlineObj.TestTypeID = BelmemexTestTypes.PowerDC

        Dim hwc = EmaxInterface.GetHadwareCapabilities()
        If hwc.IsModularSeries() Then
            Return RunPowerCaptureMSeries(powerAtd, commonATD, 2, message)
        Else
            Return RunPowerCapturePreMseries(powerAtd, commonATD, 2, message)
        End If
    End Function

    Public Function CaptureDemod(ByRef demodAtd As ZenroLin.belmemex.emax.ActiveTestData.clsDemodulation, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDemod
        SetDriverHybridProperty()
        SetDriverWyeConnectionProperty(commonATD)

        _onlineObj.TestTypeID = BelmemexTestTypes.Demodulation

        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True

        Dim RetryCntr As Integer
        Dim statusValue As eCaptureStatus

        Debug.WriteLine($"Using MTAP PT: {_onlineObj.UsingMTapPT}")

        For RetryCntr = 1 To 3
            ' The driver's demodulation call takes no multi-capture or progress arguments. It gets
            ' data set 1 and its own caption.
            statusValue = _onlineObj.CaptureDemod(
                demodAtd.SampNum, demodAtd.CarrierFreq, demodAtd.SampFreqFactor,
                demodAtd.rawData, demodAtd.SampFreq, commonATD.m_TestDataQuality,
                message, _refs.location, _refs.ActiveSelection.isPractice, 1, "Demodulation")

            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                If (statusValue = BelmemexHardwareCaptureStatus.CancleCapture) Then
                    Return statusValue
                End If
                Dim i32Bit() As Integer = Array.ConvertAll(Of Short, Integer)(demodAtd.rawData, Function(a) Double.Parse(a))
                demodAtd.rawData = i32Bit
                Exit For
            End If
        Next
        Return statusValue
    End Function

    Public Function CaptureInrush(ByRef inrushAtd As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, CalValue As Single, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureInrush
        ' TestTypeID is set before delegating because the five-argument overload does not set it.
        ' Callers of that overload directly must set TestTypeID themselves.
        _onlineObj.TestTypeID = BelmemexTestTypes.InRushStartUp
        Return CaptureInrush(inrushAtd, commonATD, CalValue, message, CShort(1))
    End Function

    Public Function CaptureDCInrush(ByRef inrushAtd As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, CalValue As Single, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCInrush
        _onlineObj.TestTypeID = BelmemexTestTypes.InRushStartUpDC
        Return CaptureInrush(inrushAtd, commonATD, CalValue, message, CShort(2))
    End Function

    Public Function CaptureAuto(ByVal EmaxTestdef(,) As String, ByVal carrierFreq As Integer, ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single, ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single,
                                ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single, ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                                ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureAuto
        ' This wrapper fixes power type 1 (AC). It does not set TestTypeID before the multi-test
        ' capture.
        Return CaptureAuto(EmaxTestdef, carrierFreq, PowerRawData, PowerSampFreq, EccenRawData, EccenSampFreq, DemodRawData, DemodSampFreq, RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact,
                               commonATD, message, CShort(1))
    End Function

    Public Function CaptureDCAuto(ByVal EmaxTestdef(,) As String, ByVal carrierFreq As Integer, ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single, ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single,
                                  ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single, ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                                  ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus Implements IHardwareCapture.CaptureDCAuto
        ' This wrapper fixes power type 2 (DC) and is otherwise identical to the AC wrapper.
        Return CaptureAuto(EmaxTestdef, carrierFreq, PowerRawData, PowerSampFreq, EccenRawData, EccenSampFreq, DemodRawData, DemodSampFreq, RotEvalRawData, RotEvalSampFreq, RotEvalSampNum, RotEvalSampFreqFact,
                               commonATD, message, CShort(2))
    End Function

    Public Function CaptureAuto(ByVal EmaxTestdef(,) As String, ByVal carrierFreq As Integer, ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single, ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single,
                                ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single, ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                                ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String, ByVal powerType As Short) As eCaptureStatus

        SetDriverHybridProperty()
        SetDriverWyeConnectionProperty(commonATD)
        Dim statusValue As eCaptureStatus
        Dim ds As New DataSet()
        Dim strMtrlReqPath As String
        Dim gotEmaxTestArray As Boolean
        Dim MultiCapture As Boolean = False
        Dim IsProgressOn As Boolean = True
        Dim rawPowerData As Short()
        Dim rawEccenData As Short()
        Dim rawDemodData As Short()
        Dim emaxTestArray() As String = Nothing
        ' These TestTypeID values select which rows of the definition file supply the test names
        ' sent to the driver.
        Dim testTypeArray() As String = {"11", "13", "14", "15"}

        ' The definition file is read from the Req folder under the install location. ReadXml
        ' throws if that file is missing or malformed, and nothing here catches it.
        strMtrlReqPath = IO.Path.Combine(_refs.location, "Req", "EmaxDef.xml")
        ds.ReadXml(strMtrlReqPath)
        gotEmaxTestArray = getEmaxTestNameArray(ds, emaxTestArray, testTypeArray)

        ' If the test names could not be read, the method returns before any hardware capture, and
        ' statusValue has not been set by the driver.
        If gotEmaxTestArray = False Then
            Return statusValue
        End If

        Dim RetryCntr As Integer

        Debug.WriteLine($"Using MTAP PT: {_onlineObj.UsingMTapPT}")

        For RetryCntr = 1 To 3
            ' The driver fills the three Short arrays declared above. Their widened copies are
            ' written back to the caller's Integer arrays only after the call reports success or
            ' cancel.
            statusValue = _onlineObj.CaptureMultiTest(EmaxTestdef, carrierFreq,
                                                      rawPowerData, PowerSampFreq, rawEccenData,
                                                          EccenSampFreq, rawDemodData, DemodSampFreq,
                                                          commonATD.m_TestDataQuality, message, _refs.location,
                                                          _refs.ActiveSelection.isPractice, powerType, emaxTestArray)
            ' Unlike the single captures, a cancel here also converts the three arrays before
            ' leaving the loop.
            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                PowerRawData = Array.ConvertAll(Of Short, Integer)(rawPowerData, Function(a) Double.Parse(a))
                EccenRawData = Array.ConvertAll(Of Short, Integer)(rawEccenData, Function(a) Double.Parse(a))
                DemodRawData = Array.ConvertAll(Of Short, Integer)(rawDemodData, Function(a) Double.Parse(a))
                Exit For
            End If
        Next

        Return statusValue

    End Function

    ''' <summary>
    ''' Builds a row filter that ORs one equality per test type. For {"11","13"} the filter is
    ''' "TestTypeID = 11 OR TestTypeID = 13". The method then copies each matching row's TestName
    ''' into the output array in the order the rows are returned.
    ''' </summary>
    Private Function getEmaxTestNameArray(ByRef dsEmaxTestDef As DataSet, ByRef EmaxTestNameArray() As String, ByVal strTestTypes() As String) As Boolean
        Dim drTestRows() As DataRow
        Dim statement As String = ""
        Dim i As Integer

        Try
            For Each TestType As String In strTestTypes
                ' " OR " is added only between terms, so the filter never starts with a connector.
                ' An empty type list leaves the filter empty, and DataTable.Select then returns
                ' every row.
                If statement <> "" Then
                    statement &= " OR "
                End If
                statement &= "TestTypeID = " & TestType
            Next
            drTestRows = dsEmaxTestDef.Tables("Test").Select(statement)
            ' The array is sized to the match count. With no matches, ReDim to -1 gives an empty
            ' array, and the method still returns True.
            ReDim EmaxTestNameArray(drTestRows.Length - 1)

            For i = 0 To drTestRows.Length - 1
                EmaxTestNameArray(i) = drTestRows(i)("TestName")
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Invalid EMAX Test Definition Information"), MultiLang.Translate("EMAX AutoTest"))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The in-rush capture on the modular tester (Online.CaptureInRush, with the arguments the P-series
    ''' board takes: channel area, trigger, calibration, CT and pre-trigger, and the capture type: one channel or all six), tried up to three times as
    ''' the other captures are; powerType is 1 for AC and 2 for DC. A success turns the 16-bit samples
    ''' into 32-bit ones, as CaptureDemod does.
    ''' </summary>
    Public Function CaptureInrush(ByRef inrushAtd As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp, ByRef commonATD As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, CalValue As Single, ByRef message As String, powerType As Short) As eCaptureStatus
        SetDriverHybridProperty()
        SetDriverWyeConnectionProperty(commonATD)
        Dim statusValue As eCaptureStatus
        ' Channel is zero-based, while the driver's area argument starts at 1, so channel 0
        ' becomes area 1.
        Dim area As Short = CShort(inrushAtd.Channel + 1)
        For retryCount As Integer = 1 To 3
            statusValue = _onlineObj.CaptureInRush(inrushAtd.SampNum, inrushAtd.CarrierFreq, inrushAtd.SampFreqFactor, inrushAtd.RawData,
                                                   inrushAtd.SampFreq, commonATD.m_TestDataQuality, area, inrushAtd.TriggerType,
                                                   inrushAtd.TriggerCurrent, CalValue, inrushAtd.CurrentTransformer, inrushAtd.PreTriggerLengthIndex,
                                                   message, _refs.location, _refs.ActiveSelection.isPractice, powerType, inrushAtd.CaptureType)
            If statusValue = BelmemexHardwareCaptureStatus.CaptureSuccess Or statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then
                If statusValue = BelmemexHardwareCaptureStatus.CancleCapture Then Return statusValue
                ' The type check leaves RawData alone if the driver already returned anything
                ' other than a Short array. Otherwise each value is widened to Integer unchanged.
                If TypeOf inrushAtd.RawData Is Short() Then
                    inrushAtd.RawData = Array.ConvertAll(Of Short, Integer)(CType(inrushAtd.RawData, Short()), Function(a) CInt(a))
                End If
                Exit For
            End If
        Next
        Return statusValue
    End Function
End Class

End Namespace

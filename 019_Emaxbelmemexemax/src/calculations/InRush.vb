' Turns a captured in-rush recording held in ActiveTestData into scaled waveforms, peak values,
' RMS series and a trimmed save window, and estimates start time, start amplitude and duration
' from an RMS curve. Each InRush wraps one ActiveTestData, and its inrush object is the shared
' state that every method reads and writes. InitInRushData loads stored data and calls
' CalcSpectrum, which loads calibration, builds x points and branches on CaptureType. Enhanced
' six-channel captures are split, scaled, searched for peaks and then windowed; oversampling
' captures get RMS and a single peak. Splitting must precede scaling, and peak finding must
' precede GetXMinForSave and GetXMaxForSave, which read the peak time.
Option Explicit On
Imports ZenroLin.belmemex.emax
Imports Emax.belmemex.emax.calibration
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.global

Namespace calculations
''' <summary>
''' Methods without an incoming_atd parameter read the atd property, including GetXMinForSave,
''' GetXMaxForSave, GetProperResolutionForSave and GetInrushCalValue. Results for a passed-in
''' ActiveTestData therefore only line up when it is this instance's atd.
''' </summary>
Public Class InRush
    ''' <summary>The kinds of in-rush test ATDRetriever loads (motor restart, start-up); each is an AC capture, power type 1.</summary>
    Public Enum Type As Short
        Startup = 1
        Restart = 1
    End Enum
    ''' <summary>
    ''' Backing store for the atd property; the constructor fills it, and every instance method that
    ''' takes no ActiveTestData argument works on it.
    ''' </summary>
    Private atd_val As ZenroLin.belmemex.emax.ActiveTestData
    Private charting As Object
    'This dimension makes references to objects in the main application
    Property References As ReferenceObjects
    ''' <summary>
    ''' Keeps both references; nothing is calculated until InitInRushData, CalcSpectrum or
    ''' CalculateAdjustedData is called.
    ''' </summary>
    Public Sub New(ByRef ref_objects As ReferenceObjects, ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
        References = ref_objects
        atd = active_test_data
    End Sub

    Public Property atd As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd_val
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            atd_val = value
        End Set
    End Property

   ''' <summary>
   ''' Prepares in-rush data outside trend analysis. Event, scalar and dynamic series are loaded
   ''' from the database in that order, then CalcSpectrum runs with probe_changed False, so stored
   ''' enhanced peaks are only replaced where CanSetPeak allows. Any exception is shown through
   ''' Debug.DisplayError and not passed on.
   ''' </summary>
   Public Sub InitInRushData(ByVal power_type As Int16)
        Try
            'Try not to put anything in here if in RMV Trend Analysis...
            If atd.com.m_Mode = Mode.TrendAnalysis Then
                Exit Sub
            Else
                'InRush shares Running Test data with everyother test, so only get get event data...
                atd.inrush.GetEventNumData(atd)
                'Get scalar information from the database.
                atd.inrush.GetScalarData(atd)
                'Get t-t information from the database.
                atd.inrush.GetACDynamicNumData(atd)
                ' CalcSpectrum is the last step, so leaving here on False ends the method just as
                ' completing it would.
                If Not CalcSpectrum(False, power_type, False, Nothing, False) Then Exit Sub
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub

   ''' <summary>
   ''' Loads calibration, builds the x-axis points and dispatches on CaptureType. is_recalc False
   ''' loads calibration for the test, with probe_changed passed through; True reloads only changed
   ''' values. ENHANCED returns CalcSixChannelSpectrum's result and OVERSAMPLING returns the RMS
   ''' result; any other type returns True without computing anything. A failed calibration load
   ''' returns False. scm_config_dataset, when given, replaces the UI's test setup in the adjustment
   ''' routines.
   ''' </summary>
   Public Function CalcSpectrum(ByVal probe_changed As Boolean, Optional ByVal power_type As Int16 = 1, Optional is_recalc As Boolean = False, Optional scm_config_dataset As DataSet = Nothing, Optional eam_test As Boolean = False) As Boolean
      Try
         ' When the selected test history has tech_type_id 9, eam_test is forced True whatever the
         ' caller passed; if this lookup throws, the exception is ignored and the argument stands.
         If atd.GetUIRef.ActiveSelection.testHistory.tech_type_id = 9 Then
            eam_test = True
         End If
      Catch ex As Exception

      End Try
      Dim calibrationClass As CalibrationValues
      If Not is_recalc Then
         If atd.inrush.CaptureType = eInRushCaptureType.ENHANCED Then
         End If
         Dim refClass As New CalibrationValues(References)
         calibrationClass = refClass
         If Not calibrationClass.LoadInrushCalValuesIntoATD(probe_changed, atd.inrush, atd.com) Then Return False
      Else
         Dim calClass As New CalibrationValues(References)
         If Not calClass.LoadChangedInrushCalValues(atd.inrush, atd.com) Then
            Return False

         End If
      End If

      ' Fills m_xPointData from the sample count, sample frequency and factor, starting at
      ' UserSelectedData_Offset; on failure Exit Function returns the Boolean default, False.
      If Not XPointDataBuilder.InRush(atd.inrush.m_xPointData, atd.inrush.SampNum, atd.inrush.SampFreqFactor, atd.inrush.SampFreq, atd.inrush.UserSelectedData_Offset) Then Exit Function
      If atd.inrush.CaptureType = eInRushCaptureType.ENHANCED Then
         If Not CalcSixChannelSpectrum(probe_changed, power_type, scm_config_dataset, eam_test) Then Return False
         Return True
      ElseIf atd.inrush.CaptureType = eInRushCaptureType.OVERSAMPLING Then
         If eam_test Then
            ' Only for EAM tests: a copy of RawData is scaled into m_AdjustedRawData with the
            ' per-phase current scale factors, CT ratio and current offset, which StartupDOUBLE in
            ' CalculateRMSData then reads. An exception here is shown and False is returned before
            ' any RMS work.
            Try
                RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), atd.inrush.m_AdjustedRawData, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.Current_OffSet, scm_config_dataset, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal)
            Catch ex As Exception
               Debug.DisplayError(ex, "")
               Return False
            End Try
         End If
         ' In Normal mode CalculateRMSData returns True without computing, so rms_calculated is
         ' True there.
         Dim rms_calculated As Boolean = CalculateRMSData(atd, power_type, eam_test)
         ' Searches RMSData and keeps the larger of the stored m_PeakAmp and any RMS value, in
         ' AdjustedChannelPeaks(0).
         Dim peaks_found As Boolean = FindMaxPeaksFromAdjustedData(atd, probe_changed)
         ' Both steps have already run before this line. The result follows the RMS step.
         Return rms_calculated
      Else
         Return True
      End If
   End Function

   ''' <summary>
   ''' Six-channel path: de-interleaves the raw capture, scales it into AdjustedRawDataSixChannel,
   ''' fills missing currents and line-to-line data, finds peaks, then picks the save resolution and
   ''' window. Errors while scaling or deriving channels are shown, and processing still continues
   ''' to the peak search. With no scm_config_dataset, Normal mode keeps the full arrays and other
   ''' modes trim them to the window; with a dataset, only trend analysis trims, into
   ''' UserSelectedData_DataPoints.
   ''' </summary>
   Private Function CalcSixChannelSpectrum(ByVal probe_changed As Boolean, Optional ByVal power_type As Int16 = 1, Optional scm_config_dataset As DataSet = Nothing, Optional eam_test As Boolean = False) As Boolean
      SplitRawData(atd, eam_test)
      ' An unset window end defaults to the whole capture length: 600000 samples per channel at a
      ' SampFreq of 10000 give 60.
      If atd.inrush.UserSelectedData_MaxUnits = 0 Then atd.inrush.UserSelectedData_MaxUnits = atd.inrush.SixChannelRawData(0).Length / atd.inrush.SampFreq
      Try
         Dim adjusteddcrawdata As Double()
         If atd.com.m_TestTypeId = 12 Or atd.com.m_TestTypeId = 24 Then
            Debug.WriteLine("Removing DC...")
         Else
            Debug.WriteLine("Skipping the remove DC...")
         End If

         Debug.WriteLine("Adjusting the raw data...")
         ' Without a dataset the test setup comes from the UI's active selection; tech_type_id 9
         ' uses the EAM adjustment routines, anything else uses AdjustSixChannelRawData.
         If scm_config_dataset Is Nothing Then
            If References.UI.activeSelection.testHistory.tech_type_id = 9 Then
               If atd.inrush.CaptureType = eInRushCaptureType.ENHANCED Then
                  If (atd.com.m_TestTypeId = 22) Then
                     ' Test type 22 uses the DC variant. Both EAM power routines scale a copy of
                     ' the interleaved RawData with voltage and current scale factors, PT and CT
                     ' ratios and offsets into adjusteddcrawdata, which SplitAdjustedRawData then
                     ' deals out six values at a time.
                     RawDataAdjustment.EAMDCAdjustPowerDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), adjusteddcrawdata, atd.inrush.VoltageScaleFactorA, atd.inrush.VoltageScaleFactorB, atd.inrush.VoltageScaleFactorC, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.PotentialTransformer, atd.inrush.Current_OffSet, atd.inrush.Voltage_OffSet, atd.GetUIRef.activeselection.test.test_setup, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal)
                  Else
                     RawDataAdjustment.EAMAdjustPowerDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), adjusteddcrawdata, atd.inrush.VoltageScaleFactorA, atd.inrush.VoltageScaleFactorB, atd.inrush.VoltageScaleFactorC, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.PotentialTransformer, atd.inrush.Current_OffSet, atd.inrush.Voltage_OffSet, atd.GetUIRef.activeselection.test.test_setup, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal, atd)
                  End If
                  SplitAdjustedRawData(atd, adjusteddcrawdata)
               Else

                  ' Scales only current values of a copy of RawData into m_AdjustedRawData;
                  ' AdjustedRawDataSixChannel is not written on this branch.
                  RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), atd.inrush.m_AdjustedRawData, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.Current_OffSet, atd.GetUIRef.activeselection.test.test_setup, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal)

               End If
            Else
               ' Non-EAM tests scale SixChannelRawData channel by channel, with power_type
               ' choosing whether offsets are added.
               AdjustSixChannelRawData(atd, power_type)
            End If
         Else
            'if old InRush
            If atd.inrush.CaptureType = eInRushCaptureType.ENHANCED Then
               ' Same choice between the DC and standard routines as in the UI branch above, but
               ' the scm_config_dataset supplies the setup.
               If (atd.com.m_TestTypeId = 22) Then
                  RawDataAdjustment.EAMDCAdjustPowerDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), adjusteddcrawdata, atd.inrush.VoltageScaleFactorA, atd.inrush.VoltageScaleFactorB, atd.inrush.VoltageScaleFactorC, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.PotentialTransformer, atd.inrush.Current_OffSet, atd.inrush.Voltage_OffSet, scm_config_dataset, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal)
               Else
                  RawDataAdjustment.EAMAdjustPowerDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), adjusteddcrawdata, atd.inrush.VoltageScaleFactorA, atd.inrush.VoltageScaleFactorB, atd.inrush.VoltageScaleFactorC, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.PotentialTransformer, atd.inrush.Current_OffSet, atd.inrush.Voltage_OffSet, scm_config_dataset, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal, atd)
               End If
               SplitAdjustedRawData(atd, adjusteddcrawdata)
            Else

               RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.inrush.RawData.Clone(), Int32()), atd.inrush.m_AdjustedRawData, atd.inrush.CurrentScaleFactorA, atd.inrush.CurrentScaleFactorB, atd.inrush.CurrentScaleFactorC, atd.inrush.CurrentTransformer, atd.inrush.Current_OffSet, atd.GetUIRef.activeselection.test.test_setup, atd.com.m_BelmemexAssetSectionId, CStr(atd.com.m_TestTypeId), 1, Mode.Normal)

            End If

         End If

         Debug.WriteLine("Calculating missing currents...")
         ' Only runs when MissingCurrents is set; the three current channels, indices 1, 3 and 5,
         ' are passed together with that setting.
         If atd.inrush.MissingCurrents Then
            InRushCalculations.CalculateMissingCurrent(atd.inrush.AdjustedRawDataSixChannel(1), atd.inrush.AdjustedRawDataSixChannel(3), atd.inrush.AdjustedRawDataSixChannel(5), atd.inrush.MissingCurrents)
         End If

         Debug.WriteLine("Calculating Line to Line...")

         ' Test type 22 uses the DC line-to-line routine, which also needs the setup, taken from
         ' the UI when no dataset was given; other tests use CalculateLineToLine on the adjusted
         ' channels alone.
         If atd.com.m_TestTypeId = 22 Then
            If scm_config_dataset Is Nothing Then
               InRushCalculations.CalculateDCLineToLine(atd.inrush.AdjustedRawDataSixChannel, atd.GetUIRef.activeselection.test.test_setup, atd.com.m_BelmemexAssetSectionId, atd.com.m_TestTypeId)
            Else

               InRushCalculations.CalculateDCLineToLine(atd.inrush.AdjustedRawDataSixChannel, scm_config_dataset, atd.com.m_BelmemexAssetSectionId, atd.com.m_TestTypeId)
            End If
         Else
            InRushCalculations.CalculateLineToLine(atd.inrush.AdjustedRawDataSixChannel)
         End If
      Catch ex As Exception
         ' Errors in scaling or derived channels are shown but not returned; the peak search below
         ' runs on whatever the arrays hold.
         Debug.DisplayError(ex, "")
      End Try
      Debug.WriteLine("Finding the peaks from the adjusted raw data...")
      ' Must run before GetXMinForSave and GetXMaxForSave, which take the time of the selected
      ' current channel's peak.
      FindMaxPeaksFromAdjustedData(atd, probe_changed)
      ' Stride for the saved data, chosen from CaptureLength; the extraction calls below keep one
      ' sample in every ResolutionReduction.
      atd.inrush.ResolutionReduction = GetProperResolutionForSave()
      If atd.com.m_Mode = Mode.TrendAnalysis Or scm_config_dataset Is Nothing Then
         Dim xmin As Single = GetXMinForSave()
         Dim xmax As Single = GetXMaxForSave()
         ' A one-second capture window runs from 0.25 s before to 0.75 s after the peak. If the
         ' data ends before xmax, both ends move earlier by the shortfall. With SampFreq 10000,
         ' xmin 0 and xmax 0.9, 9000 points are needed; with 8000 available the shift is 0.1 s,
         ' giving 0 to 0.8 s, with xmin clamped at 0.
         If atd.inrush.CaptureLength = 1 Then
            Dim iDataPointsNeeded As Integer = atd.inrush.SampFreq * xmax
            If atd.inrush.SixChannelRawData(0).Length < iDataPointsNeeded Then
               Dim diff As Integer = iDataPointsNeeded - atd.inrush.SixChannelRawData(0).Length
               Dim minus_value As Single = diff / atd.inrush.SampFreq
               Dim new_xmin As Single = xmin - minus_value
               Dim new_xmax As Single = xmax - minus_value
               If new_xmin < 0 Then new_xmin = 0
               xmin = new_xmin
               xmax = new_xmax
            End If
         End If
         ' Offset and MaxUnits hold the window's start and end in the units GetXMinForSave and
         ' GetXMaxForSave return.
         atd.inrush.UserSelectedData_Offset = xmin
         atd.inrush.UserSelectedData_MaxUnits = xmax

         ' Outside Normal mode a failed RMS calculation ends here with False, leaving the arrays
         ' untrimmed.
         If Not CalculateRMSData(atd, power_type, eam_test) Then Return False
         If scm_config_dataset Is Nothing Then
            ' Normal mode without a dataset returns the full, untrimmed six-channel data as the
            ' user selection; UserSelectedData_SampleNumber is also set only when tech_type_id is
            ' not 9.
            If atd.com.m_Mode = Mode.Normal And scm_config_dataset Is Nothing Then
               If scm_config_dataset Is Nothing Then
                  If References.UI.activeSelection.testHistory.tech_type_id = 9 Then
                     atd.inrush.UserSelectedData_DataPoints = atd.inrush.SixChannelRawData
                     Return True
                  Else
                     atd.inrush.UserSelectedData_DataPoints = atd.inrush.SixChannelRawData
                     atd.inrush.UserSelectedData_SampleNumber = atd.inrush.UserSelectedData_DataPoints(0).length
                     Return True
                  End If
               End If
            End If

            ' Reached outside Normal mode without a dataset: raw and adjusted channels are both
            ' cut to xmin..xmax and thinned by ResolutionReduction, and the trimmed raw data
            ' becomes the user selection.
            atd.inrush.SixChannelRawData = ExtractRawDataBetweenBoundsSixChannel(atd.inrush.SixChannelRawData, xmin, xmax, atd.inrush.SampFreq, atd.inrush.ResolutionReduction)
            atd.inrush.AdjustedRawDataSixChannel = ExtractRawDataBetweenBounds(atd.inrush.AdjustedRawDataSixChannel, xmin, xmax, atd.inrush.SampFreq, atd.inrush.ResolutionReduction)
            atd.inrush.UserSelectedData_DataPoints = atd.inrush.SixChannelRawData
            atd.inrush.UserSelectedData_SampleNumber = atd.inrush.UserSelectedData_DataPoints(0).length
         Else
            ' With a dataset in trend analysis, the window end is SampNum / SampFreqFactor
            ' converted to Integer, for example 600 / 10 = 60. The trimmed copy goes to
            ' UserSelectedData_DataPoints, while SixChannelRawData keeps every sample.
            Dim newxmax As Integer = atd.inrush.SampNum / atd.inrush.SampFreqFactor
            atd.inrush.UserSelectedData_DataPoints = ExtractRawDataBetweenBoundsSixChannel(atd.inrush.SixChannelRawData, xmin, newxmax, atd.inrush.SampFreq, atd.inrush.ResolutionReduction)
            atd.inrush.AdjustedRawDataSixChannel = ExtractRawDataBetweenBounds(atd.inrush.AdjustedRawDataSixChannel, xmin, newxmax, atd.inrush.SampFreq, atd.inrush.ResolutionReduction)
            atd.inrush.UserSelectedData_SampleNumber = atd.inrush.UserSelectedData_DataPoints(0).length
            Return True
         End If
      End If
      Return True
   End Function

   ''' <summary>
   ''' Averages each channel from SixChannelDataLowerBound up to but not including
   ''' SixChannelDataUpperBound and subtracts that average from every sample of the channel; the
   ''' divisor equals the number of summed samples. Example: bounds 0 and 1000 with a total of 5000
   ''' give an average of 5, so each sample drops by 5. A channel averaging exactly 0 is left
   ''' untouched.
   ''' </summary>
   Private Sub RemoveDcOffset()
      'This routine does not work properly...
      Debug.WriteLine("RemoveDCOffset -----")
      Try
         Dim denominator As Int32 = atd.inrush.SixChannelDataUpperBound - atd.inrush.SixChannelDataLowerBound
         For channel As Integer = 0 To 5
            Dim total As Double = 0
            Dim avg As Double = 0
            For j As Integer = atd.inrush.SixChannelDataLowerBound To atd.inrush.SixChannelDataUpperBound - 1
               total += atd.inrush.SixChannelRawData(channel)(j)
            Next
            avg = total / denominator
            Debug.WriteLine("Channel: " & channel & "     total: " & total & "     denominator: " & denominator & "     average: " & avg)
            If Not avg = 0 Then
               For i As Integer = 0 To atd.inrush.SixChannelRawData(channel).Length - 1
                  atd.inrush.SixChannelRawData(channel)(i) -= avg
               Next
            End If
         Next
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
      Debug.WriteLine("-----------------")
   End Sub

   ''' <summary>
   ''' Records peak magnitudes and their times. Oversampling captures search RMSData and keep the
   ''' result in AdjustedChannelPeaks(0); enhanced captures search each adjusted channel. Returns
   ''' True, or shows the error and returns False if an exception occurs.
   ''' </summary>
   Private Function FindMaxPeaksFromAdjustedData(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal probe_changed As Boolean) As Boolean
      Try
         With incoming_atd.inrush
            ' The search starts from the stored m_PeakAmp, so a value only replaces it when larger
            ' in magnitude. Time is index × SampFreqFactor / SampFreq: index 50 with factor 10 at
            ' 10000 gives 0.05 s.
            If .CaptureType = eInRushCaptureType.OVERSAMPLING Then
               For i As Integer = 0 To .RMSData.Length - 1
                  If Math.Abs(.m_PeakAmp) < Math.Abs(.RMSData(i)) Then
                     .m_PeakAmp = Math.Abs(.RMSData(i))
                     .m_PeakTime = i * (.SampFreqFactor / .SampFreq)
                     .AdjustedChannelPeaks(0) = New ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp.VoltageCurrentPeak(.m_PeakAmp, .m_PeakTime)
                  End If
               Next
               Return True
            ElseIf .CaptureType = eInRushCaptureType.ENHANCED Then
               ' Trend analysis resets every peak, then searches only from
               ' SixChannelDataLowerBound to SixChannelDataUpperBound - 1, so values outside that
               ' range are ignored.
               If incoming_atd.com.m_Mode = Mode.TrendAnalysis Then
                  For channel = 0 To .AdjustedChannelPeaks.Length - 1
                     .AdjustedChannelPeaks(channel) = New ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp.VoltageCurrentPeak
                  Next
                  'Find old and new max values
                  For channel As Integer = 0 To CType(.AdjustedRawDataSixChannel, Object()).Length - 1
                     For j As Integer = .SixChannelDataLowerBound To .SixChannelDataUpperBound - 1
                        Dim new_val As Double = .AdjustedRawDataSixChannel(channel)(j)
                        If Math.Abs(new_val) > Math.Abs(.AdjustedChannelPeaks(channel).Value) Then
                           .AdjustedChannelPeaks(channel).Value = Math.Abs(new_val)
                           .AdjustedChannelPeaks(channel).Time = j * (.SampFreqFactor / .SampFreq)
                        End If
                     Next
                  Next
               Else
                  ' Outside trend analysis the whole of each channel is searched; the temporary
                  ' arrays have nine slots, so channel indices up to 8 fit.
                  Dim peak_value As Single
                  Dim temp_max_value(8) As Single
                  Dim temp_max_peak_index(8) As Single
                  For channel As Integer = 0 To CType(.AdjustedRawDataSixChannel, Object()).Length - 1
                     Dim last_index As Integer = CType(.AdjustedRawDataSixChannel, Object())(channel).Length - 1
                     For i As Integer = 0 To last_index
                        peak_value = CType(.AdjustedRawDataSixChannel, Object())(channel)(i)
                        If Math.Abs(peak_value) > Math.Abs(temp_max_value(channel)) Then
                           temp_max_peak_index(channel) = i
                           temp_max_value(channel) = Math.Abs(CType(.AdjustedRawDataSixChannel, Object())(channel)(i))
                        End If
                     Next
                  Next

                  Dim delta_t As Single
                  delta_t = (incoming_atd.inrush.UserSelectedData_MaxUnits - incoming_atd.inrush.UserSelectedData_Offset) / incoming_atd.inrush.UserSelectedData_SampleNumber
                  Dim start_time As Single
                  start_time = temp_max_peak_index(1) * (1 / incoming_atd.inrush.SampFreq) + incoming_atd.inrush.UserSelectedData_Offset

                  ' Each peak's time is refreshed from the new index, but its value is updated
                  ' only when CanSetPeak returns True.
                  For channel = 0 To .AdjustedChannelPeaks.Length - 1
                     .AdjustedChannelPeaks(channel).Time = temp_max_peak_index(channel) * (incoming_atd.inrush.SampFreqFactor / incoming_atd.inrush.SampFreq)
                     If CanSetPeak(probe_changed, .AdjustedChannelPeaks(channel).Value, channel) Then
                        .AdjustedChannelPeaks(channel).Value = Math.Abs(temp_max_value(channel))
                     End If
                  Next
               End If
            End If
         End With
         Return True
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
      Return False
   End Function

   ''' <summary>
   ''' Decides whether a stored peak may be replaced. This holds after a probe change, when the
   ''' stored value is 0 or -9999, and for indices 6, 7 and 8, which IsLineToLine treats as
   ''' line-to-line. Any other stored value is kept.
   ''' </summary>
   Private Function CanSetPeak(ByVal probe_changed As Boolean, ByVal peak_value As Single, ByVal channel_index As Integer) As Boolean
      If probe_changed Then Return True
      If peak_value = 0 Or peak_value = -9999 Then Return True
      If IsLineToLine(channel_index) Then Return True
      Return False
   End Function

   Private Function IsLineToLine(ByVal index_val As Integer) As Boolean
      'line to line voltage channels = 6,7,8
      If index_val = 6 Then
         Return True
      ElseIf index_val = 7 Then
         Return True
      ElseIf index_val = 8 Then
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Recomputes scaled data for the given ActiveTestData, for enhanced captures only; other
   ''' capture types return True unchanged. Channels are split only when channel 0 is missing, then
   ''' scaled, and peaks are found with probe_changed False. In trend analysis the sample rate is
   ''' divided by the save resolution and the data windowed. Exceptions are shown and then rethrown
   ''' to the caller.
   ''' </summary>
   Public Function CalculateAdjustedData(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal power_type As Integer = 1) As Boolean
      Try
         If incoming_atd.inrush.CaptureType = eInRushCaptureType.ENHANCED Then
            If incoming_atd.inrush.SixChannelRawData(0) Is Nothing Then SplitRawData(incoming_atd)
            AdjustSixChannelRawData(incoming_atd, power_type)
            FindMaxPeaksFromAdjustedData(incoming_atd, False)
            incoming_atd.inrush.ResolutionReduction = GetProperResolutionForSave()
            If incoming_atd.com.m_Mode = Mode.TrendAnalysis Then
               Dim xmin As Single = GetXMinForSave()
               Dim xmax As Single = GetXMaxForSave()
               ' Dividing by ResolutionReduction matches the rate to the thinned data: defSampFreq
               ' 20000 with a reduction of 4 gives 5000. With defSampFreq set, the rate is always
               ' derived from the defaults, so a second call does not divide twice; without it,
               ' the current SampFreq is divided in place.
               If Not incoming_atd.inrush.defSampFreq = 0 Then
                  incoming_atd.inrush.SampFreq = incoming_atd.inrush.defSampFreq / incoming_atd.inrush.ResolutionReduction
                  incoming_atd.inrush.SampFreqFactor = incoming_atd.inrush.defSampFreqFactor / incoming_atd.inrush.ResolutionReduction
               Else
                  incoming_atd.inrush.SampFreq = incoming_atd.inrush.SampFreq / incoming_atd.inrush.ResolutionReduction
                  incoming_atd.inrush.SampFreqFactor = incoming_atd.inrush.SampFreqFactor / incoming_atd.inrush.ResolutionReduction
               End If

               ' Same shift as in CalcSixChannelSpectrum, but the points needed are counted with
               ' the already reduced SampFreq.
               If incoming_atd.inrush.CaptureLength = 1 Then
                  Dim iDataPointsNeeded As Integer = incoming_atd.inrush.SampFreq * xmax
                  If incoming_atd.inrush.SixChannelRawData(0).Length < iDataPointsNeeded Then
                     Dim diff As Integer = iDataPointsNeeded - incoming_atd.inrush.SixChannelRawData(0).Length
                     Dim minus_value As Single = diff / incoming_atd.inrush.SampFreq
                     Dim new_xmin As Single = xmin - minus_value
                     Dim new_xmax As Single = xmax - minus_value
                     If new_xmin < 0 Then new_xmin = 0
                     xmin = new_xmin
                     xmax = new_xmax
                  End If
               End If

               ' The arrays are cut and thinned only when no default rate is stored; otherwise
               ' they keep their length and only the window bounds change.
               If incoming_atd.inrush.defSampFreq = 0 Then
                  incoming_atd.inrush.SixChannelRawData = ExtractRawDataBetweenBoundsSixChannel(incoming_atd.inrush.SixChannelRawData, xmin, xmax, incoming_atd.inrush.SampFreq, incoming_atd.inrush.ResolutionReduction)
                  incoming_atd.inrush.AdjustedRawDataSixChannel = ExtractRawDataBetweenBounds(incoming_atd.inrush.AdjustedRawDataSixChannel, xmin, xmax, incoming_atd.inrush.SampFreq, incoming_atd.inrush.ResolutionReduction)
               End If
               incoming_atd.inrush.UserSelectedData_DataPoints = incoming_atd.inrush.SixChannelRawData
               incoming_atd.inrush.UserSelectedData_Offset = xmin
               incoming_atd.inrush.UserSelectedData_MaxUnits = xmax
               incoming_atd.inrush.UserSelectedData_SampleNumber = incoming_atd.inrush.UserSelectedData_DataPoints(0).length
            End If
         End If
         Return True
      Catch ex As Exception
         Debug.DisplayError(ex, "")
         Throw ex
      End Try
   End Function

   ''' <summary>
   ''' For a one-second capture, the window starts 0.25 s before the selected current channel's
   ''' peak, clamped at 0. A peak at 0.6 s gives 0.35, and one at 0.1 s gives 0. Longer captures
   ''' start at 0. If reading the peak throws, the error is shown and the function returns its
   ''' default, 0.
   ''' </summary>
   Private Function GetXMinForSave() As Single
      Try
         Select Case atd.inrush.CaptureLength
            Case 1
               Dim peak_score_pair As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp.VoltageCurrentPeak = atd.inrush.AdjustedChannelPeaks(GetCorrectCurrentChannel)
               Dim peak_value As Single = peak_score_pair.Time
               Dim min_value As Single = peak_value - 0.25
               min_value = Math.Max(0, min_value)
               Return min_value
            Case Else
               Return 0
         End Select
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Function

   ''' <summary>
   ''' For a one-second capture, the window ends 0.75 s after the peak, so a peak at 0.6 s gives
   ''' 1.35. Together with GetXMinForSave it spans one second unless clamped. Other captures end at
   ''' CaptureLength. An exception yields 0 after the error is shown.
   ''' </summary>
   Private Function GetXMaxForSave() As Single
      Try
         Select Case atd.inrush.CaptureLength
            Case 1
               Dim peak_score_pair As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp.VoltageCurrentPeak = atd.inrush.AdjustedChannelPeaks(GetCorrectCurrentChannel)
               Dim peak_value As Single = peak_score_pair.Time
               Dim min_value As Single = peak_value + 0.75
               Return min_value
            Case Else
               Return atd.inrush.CaptureLength
         End Select
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Function

   ''' <summary>
   ''' Channels alternate voltage and current per phase (0 VA, 1 IA, 2 VB, 3 IB, 4 VC, 5 IC, as
   ''' GetInrushCalValue maps them), so SelectedChannel 0, 1 or 2 becomes current channel 1, 3 or 5.
   ''' </summary>
   Private Function GetCorrectCurrentChannel() As Integer
      Return atd.inrush.SelectedChannel * 2 + 1
   End Function

   ''' <summary>
   ''' Cuts every channel to the samples between x_axis_min and x_axis_max, keeping every
   ''' resolution_value-th one. Indices are samp_freq × bound, converted to Integer, and the count
   ''' is the floor of the span over the stride. Example: 10000, 0.35 to 1.35 and stride 4 give
   ''' indices 3500 to 13500 and 2500 samples at 3500, 3504 and so on. Every input channel must
   ''' reach the last picked index. On an exception, the error is shown and Nothing is returned.
   ''' </summary>
   Private Function ExtractRawDataBetweenBounds(ByVal raw_data As Object(), ByVal x_axis_min As Single, ByVal x_axis_max As Single, ByVal samp_freq As Single, ByVal resolution_value As Int32) As Object()
      Try
         Dim lower_data_point_index As Integer = samp_freq * x_axis_min
         Dim upper_data_point_index As Integer = samp_freq * x_axis_max

         Dim new_raw_data_size As Integer = Math.Floor((upper_data_point_index - lower_data_point_index) / resolution_value)
         Dim temp_return_raw_data(raw_data.Length - 1) As Object
         For i As Integer = 0 To temp_return_raw_data.Length - 1
            temp_return_raw_data(i) = New Double(new_raw_data_size - 1) {}
         Next
         For i As Integer = 0 To temp_return_raw_data.Length - 1
            For j As Integer = 0 To new_raw_data_size - 1
               Dim true_index As Integer = lower_data_point_index + (j * resolution_value)
               temp_return_raw_data(i)(j) = raw_data(i)(true_index)
            Next
         Next
         Return temp_return_raw_data
      Catch ex As Exception
         Debug.DisplayError(ex, "")
         Return Nothing
      End Try
   End Function

   ''' <summary>
   ''' Same selection as ExtractRawDataBetweenBounds, typed as Array() to suit SixChannelRawData and
   ''' UserSelectedData_DataPoints; output channels are Double arrays even when the input held Int32
   ''' counts.
   ''' </summary>
   Private Function ExtractRawDataBetweenBoundsSixChannel(ByVal raw_data As Object(), ByVal x_axis_min As Single, ByVal x_axis_max As Single, ByVal samp_freq As Single, ByVal resolution_value As Int32) As Array()
      Try
         Dim lower_data_point_index As Integer = samp_freq * x_axis_min
         Dim upper_data_point_index As Integer = samp_freq * x_axis_max

         Dim new_raw_data_size As Integer = Math.Floor((upper_data_point_index - lower_data_point_index) / resolution_value)
         Dim temp_return_raw_data(raw_data.Length - 1) As Array
         For i As Integer = 0 To temp_return_raw_data.Length - 1
            temp_return_raw_data(i) = New Double(new_raw_data_size - 1) {}
         Next
         For i As Integer = 0 To temp_return_raw_data.Length - 1
            For j As Integer = 0 To new_raw_data_size - 1
               Dim true_index As Integer = lower_data_point_index + (j * resolution_value)
               temp_return_raw_data(i)(j) = raw_data(i)(true_index)
            Next
         Next
         Return temp_return_raw_data
      Catch ex As Exception
         Debug.DisplayError(ex, "")
         Return Nothing
      End Try

   End Function

   ''' <summary>
   ''' Converts counts to engineering units per channel. Even voltage channels become count ×
   ''' PotentialTransformer / voltage scale factor; odd current channels become count ×
   ''' CurrentTransformer / current scale factor. Returns False only if an exception is raised.
   ''' </summary>
   Private Shared Function AdjustSixChannelRawData(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal power_type As Int16 = 1,
                                            Optional scm_config_dataset As DataSet = Nothing) As Boolean
      Dim i As Int32 = 0
      Try
         Dim countofdata As Long = incoming_atd.inrush.SixChannelRawData(0).Length - 1
         For j As Integer = 0 To CType(incoming_atd.inrush.AdjustedRawDataSixChannel, Object()).Length - 1
            ' Each adjusted channel is reallocated to channel 0's length, so every raw channel
            ' must be at least that long. A channel whose scale factor is 0 keeps these zeros. They
            ' are Double arrays, as CalculateMissingCurrent takes them.
            CType(incoming_atd.inrush.AdjustedRawDataSixChannel, Object())(j) = New Double(CInt(countofdata)) {}
         Next

         With incoming_atd.inrush
            For i = 0 To incoming_atd.inrush.SixChannelRawData(0).Length - 1
               ' power_type 1 scales counts alone; any other value also adds the scaled offset,
               ' equivalent to (count + offset) × ratio / factor. Example: count 1000, PT 1 and
               ' factor 10 give 100; with Voltage_OffSet 5 the power branch gives 100.5.
               If power_type = 1 Then
                  'voltage
                  If Not .VoltageScaleFactorA = 0 Then .AdjustedRawDataSixChannel(0)(i) = (.SixChannelRawData(0)(i) * .PotentialTransformer) / (.VoltageScaleFactorA)
                  If Not .CurrentScaleFactorA = 0 Then .AdjustedRawDataSixChannel(1)(i) = (.SixChannelRawData(1)(i) * .CurrentTransformer) / .CurrentScaleFactorA
                  If Not .VoltageScaleFactorB = 0 Then .AdjustedRawDataSixChannel(2)(i) = (.SixChannelRawData(2)(i) * .PotentialTransformer) / (.VoltageScaleFactorB)
                  If Not .CurrentScaleFactorB = 0 Then .AdjustedRawDataSixChannel(3)(i) = (.SixChannelRawData(3)(i) * .CurrentTransformer) / .CurrentScaleFactorB
                  If Not .VoltageScaleFactorC = 0 Then .AdjustedRawDataSixChannel(4)(i) = (.SixChannelRawData(4)(i) * .PotentialTransformer) / (.VoltageScaleFactorC)
                  If Not .CurrentScaleFactorC = 0 Then .AdjustedRawDataSixChannel(5)(i) = (.SixChannelRawData(5)(i) * .CurrentTransformer) / .CurrentScaleFactorC
               Else
                  'power
                  If Not .VoltageScaleFactorA = 0 Then .AdjustedRawDataSixChannel(0)(i) = ((.SixChannelRawData(0)(i) * .PotentialTransformer) / (.VoltageScaleFactorA)) + (.Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorA)
                  If Not .CurrentScaleFactorA = 0 Then .AdjustedRawDataSixChannel(1)(i) = ((.SixChannelRawData(1)(i) * .CurrentTransformer) / .CurrentScaleFactorA) + (.Current_OffSet * .CurrentTransformer / .CurrentScaleFactorA)
                  If Not .VoltageScaleFactorB = 0 Then .AdjustedRawDataSixChannel(2)(i) = ((.SixChannelRawData(2)(i) * .PotentialTransformer) / (.VoltageScaleFactorB)) + (.Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorB)
                  If Not .CurrentScaleFactorB = 0 Then .AdjustedRawDataSixChannel(3)(i) = ((.SixChannelRawData(3)(i) * .CurrentTransformer) / .CurrentScaleFactorB) + (.Current_OffSet * .CurrentTransformer / .CurrentScaleFactorB)
                  If Not .VoltageScaleFactorC = 0 Then .AdjustedRawDataSixChannel(4)(i) = ((.SixChannelRawData(4)(i) * .PotentialTransformer) / (.VoltageScaleFactorC)) + (.Voltage_OffSet * .PotentialTransformer / .VoltageScaleFactorC)
                  If Not .CurrentScaleFactorC = 0 Then .AdjustedRawDataSixChannel(5)(i) = ((.SixChannelRawData(5)(i) * .CurrentTransformer) / .CurrentScaleFactorC) + (.Current_OffSet * .CurrentTransformer / .CurrentScaleFactorC)
               End If
            Next
         End With
         Return True
      Catch ex As Exception
         Debug.DisplayError(ex, "")
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Moves data between the interleaved RawData and the six per-channel arrays. Outside Normal
   ''' mode, or for auto tests, RawData is dealt out by i Mod 6: 12 values give two samples per
   ''' channel, and value 7 lands in channel 1. A length that is not a multiple of 6 leaves the
   ''' first channels one sample longer. SixChannelRawData may hold at most six channels, the size
   ''' of data_array.
   ''' </summary>
   Private Shared Sub SplitRawData(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal is_eam_test_history As Boolean = False)
      Try
         ' Manual tests in Normal mode already hold per-channel data. For EAM history, that data
         ' is woven back into RawData sample by sample in channel order 0 to 5, because the EAM
         ' adjustment routines read RawData.
         If incoming_atd.com.m_Mode = Mode.Normal AndAlso incoming_atd.com.isAutoTest = False Then
            If Not is_eam_test_history Then
               Exit Sub
            Else
               ' Six Int32 slots per sample: 1000 samples per channel give 6000 entries, indices 0
               ' to 5999.
               Dim adjusted_data_temp(incoming_atd.inrush.SixChannelRawData(0).Length * 6 - 1) As Int32
               incoming_atd.inrush.RawData = CType(adjusted_data_temp, Array)
               Dim index As Int32 = 0
               For i As Integer = 0 To incoming_atd.inrush.SixChannelRawData(0).Length - 1
                  incoming_atd.inrush.RawData(index) = incoming_atd.inrush.SixChannelRawData(0)(i)
                  index += 1
                  incoming_atd.inrush.RawData(index) = incoming_atd.inrush.SixChannelRawData(1)(i)
                  index += 1
                  incoming_atd.inrush.RawData(index) = incoming_atd.inrush.SixChannelRawData(2)(i)
                  index += 1
                  incoming_atd.inrush.RawData(index) = incoming_atd.inrush.SixChannelRawData(3)(i)
                  index += 1
                  incoming_atd.inrush.RawData(index) = incoming_atd.inrush.SixChannelRawData(4)(i)
                  index += 1
                  incoming_atd.inrush.RawData(index) = incoming_atd.inrush.SixChannelRawData(5)(i)
                  index += 1
               Next
               Exit Sub
            End If
         End If
         Dim data_array(5) As List(Of Int32)
         For channel = 0 To incoming_atd.inrush.SixChannelRawData.Length - 1
            data_array(channel) = New List(Of Integer)
         Next
         Dim current_channel_index As Int32 = 0
         For i As Int32 = 0 To incoming_atd.inrush.RawData.Length - 1
            current_channel_index = i Mod 6
            data_array(current_channel_index).Add(incoming_atd.inrush.RawData(i))
         Next
         For channel = 0 To incoming_atd.inrush.SixChannelRawData.Length - 1
            incoming_atd.inrush.SixChannelRawData(channel) = data_array(channel).ToArray
         Next
         Dim test As String = ""
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Sub

   ''' <summary>
   ''' Deals the interleaved Double output of the EAM adjustment routines into
   ''' AdjustedRawDataSixChannel by i Mod 6, the same way SplitRawData treats RawData; 12 values
   ''' give two per channel.
   ''' </summary>
   Private Shared Sub SplitAdjustedRawData(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal temp_array() As Double)
      Try
         Dim data_array(5) As List(Of Double)
         For channel = 0 To incoming_atd.inrush.AdjustedRawDataSixChannel.Length - 1
            data_array(channel) = New List(Of Double)
         Next
         Dim current_channel_index As Int32 = 0
         For i As Int32 = 0 To temp_array.Length - 1
            current_channel_index = i Mod 6
            data_array(current_channel_index).Add(temp_array(i))
         Next
         For channel = 0 To incoming_atd.inrush.AdjustedRawDataSixChannel.Length - 1
            incoming_atd.inrush.AdjustedRawDataSixChannel(channel) = data_array(channel).ToArray
         Next
         Dim test As String = ""
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Sub

   ''' <summary>
   ''' Outside Normal mode, deals RawData into the first three channel lists by i Mod 3. Lists 3 to
   ''' 5 are created but receive nothing, so those channels become empty arrays.
   ''' </summary>
   Private Shared Sub SplitRawDataSingle(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData)
      Try
         If incoming_atd.com.m_Mode = Mode.Normal Then Exit Sub
         Dim data_array(5) As List(Of Int32)
         For channel = 0 To incoming_atd.inrush.SixChannelRawData.Length - 1
            data_array(channel) = New List(Of Integer)
         Next
         Dim current_channel_index As Int32 = 0
         For i As Int32 = 0 To incoming_atd.inrush.RawData.Length - 1
            current_channel_index = i Mod 3
            data_array(current_channel_index).Add(incoming_atd.inrush.RawData(i))
         Next
         For channel = 0 To incoming_atd.inrush.SixChannelRawData.Length - 1
            incoming_atd.inrush.SixChannelRawData(channel) = data_array(channel).ToArray
         Next
         Dim test As String = ""
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Sub
   ''' <summary>
   ''' Outside Normal mode, groups m_AdjustedRawData round-robin by i Mod 3 into three lists and
   ''' writes each list back into m_AdjustedRawData at its channel index.
   ''' </summary>
   Private Shared Sub SplitAdjustedRawDataSingle(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData)
      Try
         If incoming_atd.com.m_Mode = Mode.Normal Then Exit Sub
         Dim data_array(2) As List(Of Int32)
         For channel = 0 To incoming_atd.inrush.m_AdjustedRawData.Length - 1
            data_array(channel) = New List(Of Integer)
         Next
         Dim current_channel_index As Int32 = 0
         For i As Int32 = 0 To incoming_atd.inrush.m_AdjustedRawData.Length - 1
            current_channel_index = i Mod 3
            data_array(current_channel_index).Add(incoming_atd.inrush.m_AdjustedRawData(i))
         Next
         For channel = 0 To incoming_atd.inrush.m_AdjustedRawData.Length - 1
            incoming_atd.inrush.m_AdjustedRawData(channel) = data_array(channel).ToArray
         Next
         Dim test As String = ""
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Sub

   ''' <summary>
   ''' Sample stride for saving, chosen from CaptureLength: 1 keeps every sample and 60 keeps every
   ''' 16th. Lengths not in the table use (CaptureLength / 15) × 4 converted to Integer, so 90 gives
   ''' 24 and 20 gives 5. The table entries 15 to 60 agree with this rule, while 1 and 5 would
   ''' otherwise get 0 and 1.
   ''' </summary>
   Public Function GetProperResolutionForSave() As Integer
      Try
         Dim factor As Integer
         Select Case atd.inrush.CaptureLength
            Case 1
               factor = 1
            Case 5
               factor = 2
            Case 15
               factor = 4
            Case 30
               factor = 8
            Case 45
               factor = 12
            Case 60
               factor = 16
            Case Else
               factor = (atd.inrush.CaptureLength / 15) * 4
         End Select
         Return factor
      Catch ex As Exception
         Debug.DisplayError(ex, "")
      End Try
   End Function


   ''' <summary>
   ''' Maps test type 12 to power_type 1, which scales counts without offsets in
   ''' AdjustSixChannelRawData, and every other type to 2.
   ''' </summary>
   Public Function GetPowerType(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData) As Integer
      If incoming_atd.com.m_TestTypeId = 12 Then
         Return 1
      Else
         Return 2
      End If
   End Function

   ''' <summary>
   ''' Produces RMS series, and returns True at once in Normal mode. Oversampling captures yield one
   ''' series in RMSData. Enhanced captures compute all six, each left in RMSData by its calculation
   ''' and copied into SixChannelRmsData. EAM tests feed already scaled data with a calibration
   ''' value of 1; others feed raw counts with the matching scale factor. Any other capture type
   ''' leaves the Select without a Return, so the result is False. Exceptions are shown and give
   ''' False.
   ''' </summary>
   Public Function CalculateRMSData(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal power_type As Integer = 1, Optional is_eam_test As Boolean = False) As Boolean
      Try
         If incoming_atd.com.m_Mode = Mode.Normal Then Return True
         Dim retbool As Boolean = True
         With incoming_atd.inrush
            Select Case .CaptureType
               Case eInRushCaptureType.OVERSAMPLING
                  If is_eam_test Then
                     ' StartupDOUBLE works on Double values, so Int32 RMSData is first replaced by
                     ' a Double copy of the same length.
                     If .RMSData.GetType.ToString = "System.Int32[]" Then
                        Dim temp_points(.RMSData.Length - 1) As Double
                        For i As Integer = 0 To .RMSData.Length - 1
                           temp_points(i) = Convert.ToDouble(.RMSData(i))
                        Next
                        .RMSData = Nothing
                        .RMSData = temp_points
                     End If
                     Return EmaxCalculations.StartupDOUBLE(incoming_atd, .m_AdjustedRawData, .SampNum, _
                                    .CarrierFreq, _
                                 .SampFreqFactor, 1.0, _
                                  .CurrentTransformer, _
                                  .RMSData, _
                                  .Current_OffSet, power_type)
                  Else
                     ' Hardware with six-channel in-rush takes the scale factor of the selected
                     ' current channel from GetInrushCalValue; otherwise the Channel property
                     ' picks phase A, B or C.
                     If EmaxInterface.GetHadwareCapabilities.SupportsSixChannelInrush Then
                        Return EmaxCalculations.Startup(incoming_atd, .RawData, .SampNum, _
                                       .CarrierFreq, .SampFreqFactor, GetInrushCalValue(GetCorrectCurrentChannel), _
                                       .CurrentTransformer, _
                                       .RMSData, _
                                       .Current_OffSet, power_type)
                     Else
                        Return EmaxCalculations.Startup(incoming_atd, .RawData, .SampNum, _
                                       .CarrierFreq, .SampFreqFactor, GetCurrentCalValueBasedOnChannel(incoming_atd), _
                                       .CurrentTransformer, _
                                       .RMSData, _
                                       .Current_OffSet, power_type)
                     End If

                  End If

               Case eInRushCaptureType.ENHANCED
                  Dim six_channel_rms_data(5) As Array
                  For channel As Int32 = 0 To 5
                     ' Even channels are voltages and odd channels are currents, in the same order
                     ' GetInrushCalValue uses.
                     Select Case channel Mod 2
                        Case 0
                           If is_eam_test Then
                              retbool = InRushCalculations.CalcInRushVoltage(incoming_atd, Array.ConvertAll(CType(.AdjustedRawDataSixChannel(channel), Double()), Function(x) x), .SampNum, _
                                                                 .CarrierFreq, _
                                                             .SampFreqFactor, 1.0, _
                                                              .PotentialTransformer, channel, _
                                                                 .RMSData, _
                                                                 .Voltage_OffSet, power_type)
                           Else
                              retbool = InRushCalculations.CalcInRushVoltage(incoming_atd, Array.ConvertAll(CType(.SixChannelRawData(channel), Int32()), Function(x) CDbl(x)), .SampNum, _
                                                                 .CarrierFreq, _
                                                             .SampFreqFactor, GetInrushCalValue(channel), _
                                                              .PotentialTransformer, channel, _
                                                                 .RMSData, _
                                                                 .Voltage_OffSet, power_type)
                           End If

                        Case 1
                           If is_eam_test Then
                              retbool = InRushCalculations.CalcInRushCurrent(incoming_atd, Array.ConvertAll(CType(.AdjustedRawDataSixChannel(channel), Double()), Function(x) x), .SampNum, _
                                                              .CarrierFreq, _
                                                          .SampFreqFactor, 1, _
                                                           .CurrentTransformer, channel, _
                                                              .RMSData, _
                                                              .Current_OffSet, power_type)
                           Else
                              retbool = InRushCalculations.CalcInRushCurrent(incoming_atd, Array.ConvertAll(CType(.SixChannelRawData(channel), Int32()), Function(x) CDbl(x)), .SampNum, _
                                              .CarrierFreq, _
                                          .SampFreqFactor, GetInrushCalValue(channel), _
                                           .CurrentTransformer, channel, _
                                              .RMSData, _
                                              .Current_OffSet, power_type)
                           End If

                     End Select
                     ' The first failing channel ends the method with False, and SixChannelRmsData
                     ' keeps its previous contents.
                     If retbool = False Then
                        Return False
                     Else
                        ' A copy is kept because RMSData is passed again to the next channel's
                        ' calculation.
                        six_channel_rms_data(channel) = CType(incoming_atd.inrush.RMSData.Clone, Array)
                     End If
                  Next
                  incoming_atd.inrush.SixChannelRmsData = six_channel_rms_data
                  Return True
               Case Else
            End Select
         End With
      Catch ex As Exception
         Debug.DisplayError(ex, "")
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Returns the scale factor for a channel index in VA, IA, VB, IB, VC, IC order; any other
   ''' index, such as 6, returns 0 through Exit Function.
   ''' </summary>
   Private Function GetInrushCalValue(ByVal channel_index As Int32) As Double
      With atd.inrush
         Select Case channel_index
            Case 0
               Return .VoltageScaleFactorA
            Case 1
               Return .CurrentScaleFactorA
            Case 2
               Return .VoltageScaleFactorB
            Case 3
               Return .CurrentScaleFactorB
            Case 4
               Return .VoltageScaleFactorC
            Case 5
               Return .CurrentScaleFactorC
            Case Else
               Exit Function
         End Select

      End With

   End Function

   ''' <summary>
   ''' Returns the current scale factor for Channel 0, 1 or 2; any other value returns 0.
   ''' </summary>
   Public Function GetCurrentCalValueBasedOnChannel(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData) As Single
      Select Case incoming_atd.inrush.Channel
         Case 0
            Return CSng((incoming_atd.inrush.CurrentScaleFactorA))
         Case 1
            Return CSng((incoming_atd.inrush.CurrentScaleFactorB))
         Case 2
            Return (CSng(incoming_atd.inrush.CurrentScaleFactorC))
      End Select
   End Function

   ''' <summary>
   ''' Estimates in-rush start time, start amplitude and duration from a chart series of Y against
   ''' X, and stores them on atd.inrush. The start index comes from GetInrushStartPoint. The end is
   ''' the first index from which the average of up to six following points falls below the minimum
   ''' after the start plus 5 %. A -1 start sets StartTime to -1 and returns False.
   ''' </summary>
   Public Function calcEstimateStartUp(ByVal chart_data_series As C1.Win.C1Chart.ChartDataSeries) As Boolean
      Dim smooth As Int16 = 20      'smoothing factor.
      Dim duration As Single        'Seconds till Begin InRush
      Dim foundpoint As Boolean     'True if we have found the point.
      Dim found_end As Boolean      'True if we have found the end of the overcurrent.
      Dim i As Int32                'counter
      Dim j As Int16
      Dim endpnt As Int32           'End point of possible rise.
      Dim start_inrush As Int32    'Start point of InRush (xmin)
      Dim start_amp As Single       'Amplitude at the start of InRush
      Dim ave As Single             'variable to store increasing values.
      Dim avgamp1 As Single
      Dim avg As Single             'average over the smoothing window.
      Dim negdiff As Single         'variable used to smooth data using ave.
      Dim startpnt As Int32
      Dim dur As Int32              'number of points to find average value.
      Dim x As Int32
      Try
         'look for two consecutive datapoints greater than 2x their following datapoints.
         'search through the data points until you we have two consecutive over 2X
         foundpoint = False
         For i = 1 To chart_data_series.Y.Length - 1
            ' A point more than twice its predecessor marks the rise: 2 followed by 5 qualifies,
            ' since 5 > 4.
            If chart_data_series.Y(i) > (chart_data_series.Y(i - 1) * 2) Then
               endpnt = i
               foundpoint = True
               Exit For
            End If
         Next i
         If foundpoint = True Then
            'calulate Start up parameters
            'Find Overcurrent.
            start_inrush = GetInrushStartPoint(chart_data_series)
            If Not (start_inrush = -1) Then
               avgamp1 = chart_data_series.X(start_inrush)
               start_amp = chart_data_series.Y(start_inrush)
               duration = chart_data_series.X(start_inrush)
            End If
            'Look for the start of InRush (NOT THE DETECTED VALUE)
            startpnt = start_inrush
            ' smooth is set to 5 here, so each averaging window below covers up to six points.
            smooth = 5
            negdiff = 0.05
            If Not (start_inrush = -1) Then
               Dim min As Single
               'set minimum to start of Overcurrent.
               min = start_amp
               ' min is the lowest Y from the start point to the end of the series, seeded with
               ' the start amplitude.
               For i = (start_inrush + 1) To chart_data_series.Y.Length - 1
                  If min > chart_data_series.Y(i) Then min = chart_data_series.Y(i)
               Next i
               'calulate duration in seconds till oercurrent.
               For i = (start_inrush + 1) To chart_data_series.Y.Length - 1
                  ave = 0
                  dur = i + smooth
                  j = 0
                  avg = 0
                  If dur > chart_data_series.Y.Length - 1 Then dur = chart_data_series.Y.Length - 1
                  For x = i To dur
                     j = j + 1
                     ave = ave + chart_data_series.Y(x)
                  Next x
                  avg = ave / j
                  ' With min 10 and negdiff 0.05 the threshold is 10.5, so a window averaging 10.4
                  ' ends the search and its first X becomes the end time. Near the end of the
                  ' series, the window shrinks to the points left.
                  If avg < min + (min * negdiff) Then
                     found_end = True
                     duration = chart_data_series.X(i)
                  End If
                  startpnt = i
                  If found_end = True Then Exit For
               Next i
            End If
         End If
         'Find end of start up before load is applied.
         'top is the start up's peak current.
         'find the lowest point between the overcurrent and the top.
         If start_inrush = -1 Then
            atd.inrush.StartTime = -1
         Else
            ' Also reached when no doubling was found: start_inrush then keeps its initial 0, so
            ' StartTime, StartAmp and Duration become 0 and True is returned. Otherwise Duration
            ' is the end X minus the start X.
            atd.inrush.StartTime = avgamp1
            atd.inrush.StartAmp = start_amp
            atd.inrush.Duration = (duration - avgamp1)
            Return True
         End If
      Catch ex As Exception
         Debug.DisplayError(ex, "Empty Exception Handler")
      End Try
   End Function

   ''' <summary>
   ''' Finds the top of the first steep rise in a chart series. After the first point more than
   ''' twice its predecessor, the scan follows higher values. When a point is not higher, it looks
   ''' ahead up to 20 points: it jumps to any higher one and continues, or else accepts the current
   ''' top. Returns -1 when there is no doubling or no top is settled.
   ''' </summary>
   Public Function GetInrushStartPoint(ByVal chart_data_series As C1.Win.C1Chart.ChartDataSeries) As Int32
      Dim j As Int32                'For smoothing.
      Dim xmin As Int32             'beginning of possible start of inrush
      Dim startpnt As Int32         'start of inrush
      Dim foundpoint, foundpnt As Boolean
      Dim index As Int32            'looping variable.
      'look for two consecutive datapoints greater than 2x their following datapoints.
      'search through the data points until you we have two consecutive over 2X
      foundpoint = False
      For index = 1 To chart_data_series.Y.Length - 1
         If chart_data_series.Y(index) > (chart_data_series.Y(index - 1) * 2) Then
            xmin = index
            foundpoint = True
            Exit For
         End If
      Next index
      Dim d As Int32                'Last point to look at.
      Dim smooth As Int16 = 20      'Number of points to look ahead.
      If foundpoint = True Then
         'find start when inrush started and load was applied.
         For index = xmin To chart_data_series.Y.Length - 1
            ' startpnt begins at 0, so the first comparison is against Y(0). Example: for Y = 1,
            ' 1, 3, 5, 4 followed by lower values, the rise is at index 2 and startpnt moves to 2,
            ' then 3. Index 4 is lower, and none of the next 20 points exceed 5, so 3 is returned.
            If chart_data_series.Y(startpnt) < chart_data_series.Y(index) Then
               startpnt = index
            Else
               d = index + smooth
               If d > chart_data_series.Y.Length - 1 Then d = chart_data_series.Y.Length - 1
               For j = (index + 1) To d
                  If chart_data_series.Y(startpnt) < chart_data_series.Y(j) Then
                     ' Changing the For counter makes the outer loop resume just after j.
                     index = j
                     startpnt = index
                     foundpnt = False
                     Exit For
                  ElseIf chart_data_series.Y(startpnt) = chart_data_series.Y(j) Then
                     foundpnt = True
                  Else
                     foundpnt = True
                  End If
               Next j
               'Exit if we found a start point.
               If foundpnt = True Then Exit For
            End If
         Next index
      Else
         Return -1
      End If
      ' foundpnt is only set inside the look-ahead. If the scan reaches the last point without a
      ' look-ahead settling, because the series is still rising or only the final point is lower,
      ' the result is -1.
      If foundpnt = True Then Return startpnt Else Return -1
   End Function

   ''' <summary>
   ''' Same estimate as the chart overload, but on x and y arrays built from RMSData. The doubling
   ''' index found here is passed to GetInrushStartPoint, so the rise is not searched for again. The
   ''' loops are bounded by RMSData.Length while the arrays hold SampNum points, so the two counts
   ''' must agree.
   ''' </summary>
   Public Function calcEstimateStartUp(ByRef incoming_atd As ZenroLin.belmemex.emax.ActiveTestData) As Boolean
      Dim smooth As Int16           'smoothing factor.
      Dim duration As Single        'Seconds till Begin InRush
      Dim foundpoint As Boolean     'True if we have found the point.
      Dim found_end As Boolean      'True if we have found the end of the overcurrent.
      Dim i As Int32                'counter
      Dim j As Int16
      Dim endpnt As Int32           'End point of possible rise.
      Dim start_inrush As Int32    'Start point of InRush (xmin)
      Dim start_amp As Single       'Amplitude at the start of InRush
      Dim ave As Single             'variable to store increasing values.
      Dim avgamp1 As Single
      Dim avg As Single             'average over the smoothing window.
      Dim negdiff As Single         'variable used to smooth data using ave.
      Dim startpnt As Int32
      Dim dur As Int32              'number of points to find average value.
      Dim x As Int32
      Try
         'look for two consecutive datapoints greater than 2x their following datapoints.
         'search through the data points until you we have two consecutive over 2X
         foundpoint = False
         Dim x_coordinates() As Single
         Dim y_coordinates() As Single
         smooth = 5
         ' X values are index × SampFreqFactor / SampFreq and Y values are the RMS amplitudes.
         convertATDInRushArrayToGraphArray(incoming_atd, x_coordinates, y_coordinates)
         For i = 1 To incoming_atd.inrush.RMSData.Length - 1
            If y_coordinates(i) > (y_coordinates(i - 1) * 2) Then
               endpnt = i
               foundpoint = True
               Exit For
            End If
         Next i
         If foundpoint = True Then
            'calulate Start up parameters
            'Find Overcurrent.
            start_inrush = GetInrushStartPoint(y_coordinates, endpnt)
            If Not (start_inrush = -1) Then
               avgamp1 = x_coordinates(start_inrush)
               start_amp = y_coordinates(start_inrush)
               duration = x_coordinates(start_inrush)
            End If
            'Look for the start of InRush (NOT THE DETECTED VALUE)
            startpnt = start_inrush
            negdiff = 0.05
            If Not (start_inrush = -1) Then
               Dim min As Single
               'set minimum to start of Overcurrent.
               min = start_amp
               For i = (start_inrush + 1) To incoming_atd.inrush.RMSData.Length - 1
                  If min > y_coordinates(i) Then min = y_coordinates(i)
               Next i
               'calulate duration in seconds till oercurrent.
               For i = (start_inrush + 1) To incoming_atd.inrush.RMSData.Length - 1
                  ave = 0
                  dur = i + smooth
                  j = 0
                  avg = 0
                  If dur > incoming_atd.inrush.RMSData.Length - 1 Then dur = incoming_atd.inrush.RMSData.Length - 1
                  For x = i To dur
                     j = j + 1
                     ave = ave + y_coordinates(x)
                  Next x
                  avg = ave / j
                  If avg < min + (min * negdiff) Then
                     found_end = True
                     duration = x_coordinates(i)
                  End If
                  startpnt = i
                  If found_end = True Then Exit For
               Next i
            End If
         End If
         'Find end of start up before load is applied.
         'top is the start up's peak current.
         'find the lowest point between the overcurrent and the top.
         If start_inrush = -1 Then
            incoming_atd.inrush.StartTime = -1
         Else
            ' As in the chart overload, when no doubling is found start_inrush stays 0, so zeros
            ' are stored and True is returned.
            incoming_atd.inrush.StartTime = avgamp1
            incoming_atd.inrush.StartAmp = start_amp
            incoming_atd.inrush.Duration = (duration - avgamp1)
            Return True
         End If
      Catch ex As Exception
         Debug.DisplayError(ex, "Empty Exception Handler")
      End Try
   End Function


   ''' <summary>
   ''' Builds plotting arrays of SampNum points. x is index × SampFreqFactor / SampFreq, so index
   ''' 100 with factor 10 at 10000 gives 0.1, and y is the RMS value. SampNum and SampFreqFactor
   ''' come from incoming_atd, but SampFreq and RMSData come from this instance's atd. Any exception
   ''' is discarded, leaving the arrays filled only as far as the loop got.
   ''' </summary>
   Public Sub convertATDInRushArrayToGraphArray(ByVal incoming_atd As ZenroLin.belmemex.emax.ActiveTestData,
                                                ByRef return_x_coordinates_array As Single(),
                                                ByRef return_y_coordinates_array As Single())

      Try
         Dim last_index As Int32 = incoming_atd.inrush.SampNum - 1
         Dim current_resolution As Int32 = incoming_atd.inrush.SampFreqFactor
         ' SampFreq is converted to Int32, while the division in the loop is floating point, not
         ' integer.
         Dim freq As Int32 = atd.inrush.SampFreq
         ReDim return_x_coordinates_array(last_index)
         ReDim return_y_coordinates_array(last_index)
         For i = 0 To last_index
            'Find the x coordinate.
            return_x_coordinates_array(i) = i * (current_resolution / freq)
            'Get the RMS amp value.
            return_y_coordinates_array(i) = atd.inrush.RMSData(i)
         Next
      Catch ex As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Array form of the chart overload's search. A beginning_point other than -1 skips the doubling
   ''' scan and starts following the rise there; the default -1 scans for the first value more than
   ''' twice its predecessor. The same 20-point look-ahead and the same -1 results apply.
   ''' </summary>
   Public Function GetInrushStartPoint(ByVal y_coordinates_array() As Single, Optional ByVal beginning_point As Int32 = -1) As Int32
      Dim j As Int32                'For smoothing.
      Dim xmin As Int32             'beginning of possible start of inrush
      Dim startpnt As Int32         'start of inrush
      Dim foundpoint, foundpnt As Boolean
      Dim index As Int32            'looping variable.
      Dim last_index As Int32 = y_coordinates_array.Length - 1


      Dim d As Int32                'Last point to look at.
      Dim smooth As Int16           'Number of points to look ahead.
      smooth = 20
      If beginning_point = -1 Then
         'look for two consecutive datapoints greater than 2x their following datapoints.
         'search through the data points until you we have two consecutive over 2X
         foundpoint = False
         For index = 1 To last_index
            If y_coordinates_array(index) > (y_coordinates_array(index - 1) * 2) Then
               xmin = index
               foundpoint = True
               Exit For
            End If
         Next index
      Else
         foundpoint = True
         xmin = beginning_point
      End If
      If foundpoint = True Then
         'find start when inrush started and load was applied.
         For index = xmin To last_index
            If y_coordinates_array(startpnt) < y_coordinates_array(index) Then
               startpnt = index
            Else
               d = index + smooth
               If d > last_index Then d = last_index
               For j = (index + 1) To d
                  If y_coordinates_array(startpnt) < y_coordinates_array(j) Then
                     ' Assigning the loop counter makes the outer scan resume just after the
                     ' higher point.
                     index = j
                     startpnt = index
                     foundpnt = False
                     Exit For
                  ElseIf y_coordinates_array(startpnt) = y_coordinates_array(j) Then
                     foundpnt = True
                  Else
                     foundpnt = True
                  End If
               Next j
               'Exit if we found a start point.
               If foundpnt = True Then Exit For
            End If
         Next index
      Else
         Return -1
      End If
      ' foundpnt is only set inside the look-ahead, so a series still rising at its last point, or
      ' lower only at its final point, returns -1.
      If foundpnt = True Then Return startpnt Else Return -1
   End Function

End Class
End Namespace

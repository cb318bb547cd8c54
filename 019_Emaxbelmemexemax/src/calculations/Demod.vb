Imports belmemex.common
Imports Emax.belmemex.emax.xverify
Imports Emax.belmemex.emax.calibration
Imports belmemex.common.emaxLimits
Imports belmemex.util
Imports belmemex.common.emaxGeneralSetup
Imports belmemex.common.emax
Imports ZenroLin.belmemex.emax
Imports FarPoint.Win.Spread
Imports C1.Win.C1Chart

Namespace calculations

Public Class Demod

    Property References As ReferenceObjects

#Region "Constructors and  properties"

    Private _atdVal As ActiveTestData
    Private _bandAlarms As BandAlarms
    Private _chartingObj As Object

    ''' <summary>
    ''' Keep the charting object assignment ahead of the atd assignment: the atd setter builds
    ''' BandAlarms from _chartingObj, so reversing them would give BandAlarms a Nothing charting
    ''' object.
    ''' </summary>
    Public Sub New(ByRef ref_objects As ReferenceObjects, ByRef active_test_data As ActiveTestData, Optional ByVal charting_object As Object = Nothing)

        'First, set our reference objects wrapper
        References = ref_objects

        If (charting_object IsNot Nothing) Then _
           _chartingObj = charting_object

        'pass a select, few, number of parameters to our object
        'we COULD simply pass references to a few necessary
        'member objects, but that makes for a bunch of references
        'being passed around, when we have a repository for all
        'our required objects, and a reference to it, ready-made.
        atd = active_test_data

    End Sub

    Public Property atd As ActiveTestData
        Get
            Return _atdVal
        End Get
        Set(value As ActiveTestData)

            ' Every assignment to atd replaces the BandAlarms instance, so any state held in the
            ' previous one is dropped.
            _atdVal = value

            If (_chartingObj Is Nothing) Then
                _bandAlarms = New BandAlarms(_atdVal, Nothing)
            Else
                _bandAlarms = New BandAlarms(_atdVal, _chartingObj)
            End If

        End Set
    End Property
#End Region

    Public Sub InitDemodData()
        Try

            ' In Online2 this setup is skipped entirely.
            If atd.com.m_Mode = Mode.Online2 Then
                Return
            End If
            atd.demod.GetEventNumData(atd)
            atd.demod.GetScalarData(atd)
            GetACDynamicNumData(atd)
            If (Not CalcSpectrum(False)) Then Return

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub

    Public Function GetACDynamicNumData(ByVal active_test_data As ActiveTestData) As Boolean
        Dim already_shown As Boolean

        Dim existing_dataset As Object = active_test_data.com.m_TestDataDataSet
        Try
            '1 use the general_setup_id from above to generate a dataset of table q_belmemex_emax_general_setup_data
            Dim ds As DataSet = getEmaxGeneralSetUp(active_test_data)
            If ds Is Nothing Then
                ' Nothing returned from this Boolean function is False.
                Return Nothing
            End If

            active_test_data.demod.dsDemodSpectrumData = ds
            Dim first As Boolean = True
            '2 create a dataset of the q_belmemex_spa_spectrum_data table
            Dim rows() As DataRow = active_test_data.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("", "ref_id Asc")
            Dim row As DataRow
            Dim dvr As New DatasetValueRetriever(existing_dataset)
            For Each row In rows

                Dim yData() As Single = Nothing
                Dim y_data_db() As Single = Nothing
                Dim x_pt_data(,) As Single = Nothing
                dvr.GetRawData(row("belmemex_mloc_type_id"), yData)
                If Not yData Is Nothing Then

                    XPointDataBuilder.Demod(yData, x_pt_data, row("range"), active_test_data.demod.SampFreqFactor, active_test_data.demod.SampFreq)

                    ' A failed dB conversion returns False, leaving earlier rows already filled.
                    If (Not ConvertArrayToDecibelVC(yData, y_data_db)) Then Return False


                    If first Then
                        'these defaults will be overridden when they are equal to the value in General Setup
                        active_test_data.demod.m_xPointData = x_pt_data
                        active_test_data.demod.DemodData = yData
                        active_test_data.demod.dbDemodData = y_data_db
                        active_test_data.demod.RangeRefID = row("ref_id")
                        active_test_data.demod.Range = row("range")
                        first = False
                    End If
                    ' Only the first row with StartWith = 1 replaces the defaults; later ones are
                    ' ignored.
                    If already_shown = False Then
                        If row("StartWith") = 1 Then
                            active_test_data.demod.m_xPointData = x_pt_data
                            active_test_data.demod.DemodData = yData
                            active_test_data.demod.dbDemodData = y_data_db
                            active_test_data.demod.RangeRefID = row("ref_id")
                            active_test_data.demod.Range = row("range")
                            already_shown = True
                        End If
                    End If
                    row("data") = yData
                    row("dBdata") = y_data_db
                    row("xPointData") = x_pt_data
                Else
                    ' A range without raw data is disabled rather than shown empty.
                    row("enabled") = 0
                End If
            Next

            Return True
        Catch ex As Exception
            Debug.Warning("Error in Demod.GetACDynamicNumData()")
            Debug.DisplayError(ex)
            ' Unlike the other handlers here, the error is rethrown after it is shown.
            Throw
        End Try


    End Function

    Public Function CalcSpectrum(probe_changed As Boolean, Optional skip_calibration As Boolean = False, Optional pdo_object As Object = Nothing, Optional eac_test As Boolean = False) As Boolean

        'lets rule of if we are in TestOnline2 or not....Store this variable under to 
        'key part of atd
        '----------
        'intitalize our calibration class
        If Not (skip_calibration) Then

            'mark in the loadedOnce table that this has been
            ' this value will be used in the charting when
            ' we load the band alarms into the chart. if the
            ' loadedOnce table has a value, then the next thing
            ' that is done is that the active test data '
            ' peaks (speed) is set to the highest peak found in 
            ' band alarms, this effectively taking it out of verification
            '
            ' setting this to true only occurs in online 1
            If atd.com.m_Mode = Mode.Online1 Then
                atd.demod.Spec.LoadedOnceBefore = True
            End If

            'set our reference objects to our combined wrapper
            'start with Demodulation specific references..
            Dim calibration_ref_objects As ReferenceObjects = ReferenceObjects.CreateReferenceObject(References.UI)
            Dim cal_values As New calibration.CalibrationValues(calibration_ref_objects)

            If (Not cal_values.LoadDemodCalValuesIntoATD(probe_changed, atd.demod, atd.com)) Then
                Return False
            End If

        End If


        If (atd.com.m_Mode = Mode.Online2) Then

            'When we load the test we check Online Mode and send them to
            ' Online 2 if needed.

            If (Not runDemodSpectrumCalculations(eac_test)) Then Return False

        Else

            'If the frequency of our carrier has changed....

            If (atd.demod.CurrentRMS_1 <> 0) Then 'false if dfl: can only occur for DemodReturnFluxValue() = 0 right now in my front-end code
                'Whether or not we changed the test, reset pctFLA if DemodNP or running NP changed
                Dim temp_value As Single = DemodCalculations.CalcPctFLA(atd)
                ' Allows a 1% band against round-off, so a recalculated 80 keeps any stored value
                ' from 79.2 to 80.8.
                If (atd.demod.PctFLA > (temp_value + temp_value * 0.01) Or atd.demod.PctFLA < (temp_value - temp_value * 0.01)) Then
                    'had to put an error tolerance because of round off error
                    atd.demod.Spec.bPercentFLADetectsNPChange = True
                    atd.demod.PctFLA = temp_value

                    If (MessageBox.Show(MultiLang.Translate("Nameplate values have been changed since this test was last updated.  Do you want to recalculate alarm peaks?"), MultiLang.Translate("Recalculate Peaks?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                        atd.demod.Spec.bReCalcPeaks = True
                    End If
                End If

                'Check whether or not the operating speed has changed
                'Get stored speed
                Dim old_op_speed As Integer = atd.demod.NPOperatingSpeed  ' Nameplate speed
                'get newly changed speed from nameplate
                Dim new_op_speed As Integer = atd.com.m_NPSpeed
                ' While a nameplate speed save is pending, the old stored speed is not compared.
                ' Otherwise the flag is set and the speed is replaced even when skip_calibration
                ' suppresses the message.
                If (Not (atd.demod.NPOperatingSpeed_pendingSave)) Then
                    If (Not (old_op_speed = new_op_speed)) Then
                        'Turn on the flag so that the speed warning will be shown to the user in FormDemodSummaryAC.vb
                        atd.demod.Spec.bNPSpeedChanged = True
                        Dim message As String = MultiLang.TranslateFormat("The nameplate operating speed has changed since the test was last saved.{2}The original speed of {0} was changed to {1}.{2}{2}Pole pass and speed alarms will be modified using the new operating speed.{2}{2}Please save the new data to prevent this message from appearing again.", atd.demod.NPOperatingSpeed, atd.com.m_NPSpeed, vbCrLf)
                        If (Not (skip_calibration)) Then MessageBox.Show(message, MultiLang.Translate("Nameplate Changed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        atd.demod.NPOperatingSpeed = atd.com.m_NPSpeed
                    End If
                End If
            End If

            BandAlarmCalculations.verifyGoodCalculatePctFLA(atd)
        End If

        ' These steps depend on each other in this order: synchronous speed, then modified speed,
        ' then demod frequency, then pole-pass frequency.
        With atd.demod
            .Spec.SyncSpeed = EmaxCalculations.SyncSpeed(.CarrierFreq, atd.com.m_NPPoles, atd.com.m_Mode)  'rpm
            .Spec.ModifiedSpeed = EmaxCalculations.ModifiedSpeed(.Spec.SyncSpeed, .CarrierFreq, atd.demod.NPOperatingSpeed, .PctFLA, atd.com.m_Mode) 'rpm
            .Spec.CalcDemodfreq = DemodCalculations.CalcFreq(.Spec.ModifiedSpeed, atd.com.m_Mode) 'Hz

            .Spec.calcPolePassFreq = EmaxCalculations.PolePassFreq(.CarrierFreq, .Spec.CalcDemodfreq, atd.com.m_NPPoles, atd.com.m_Mode) 'Hz

        End With

        'call this as many times as your dataset needs to get filled with entries
        If (_bandAlarms.Initialize(pdo_object)) Then

            Select Case (atd.com.m_AssetTypeID)

                Case AssetTypeID.InductionMotor, AssetTypeID.Alternator, AssetTypeID.Motor
                    ' In Online1 with calibration, LoadedOnceBefore is already True here, so the
                    ' speed is not taken from the band alarms.
                    If (Not atd.demod.Spec.LoadedOnceBefore) Then       'stop it after the first time into the chart

                        ' the PeakFreq of the PeakFreq band alarm is in RPM so convert it to CPM.
                        atd.demod.Speed = CSng(atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(0)("PeakFreq") * 60)
                    End If

                Case Else

            End Select

            ' With SyncSpeed 1800, fpSpeedFq 2 and 4 poles this gives 1800 - 60 * (2 / 4) = 1770.
            atd.demod.Spec.fpSpeed = atd.demod.Spec.SyncSpeed - 60 * (atd.demod.Spec.fpSpeedFq / atd.com.m_NPPoles)
            ' search and set the peaks to the above dataset. This is set by data name in the alarm description set in the DB

            Return True
        End If


        Return False

    End Function

    Public Function RecalcAndEditDefaultBandAlarms(Optional verify_first As Boolean = False) As Boolean


        Return _bandAlarms.RecalcAndEditDefaultBandAlarms(verify_first)

    End Function

    Public Function runDemodSpectrumCalculations(Optional eac_test As Boolean = False) As Boolean
        Dim already_shown As Boolean
        Try
            'After we load the band alarm data, we then load the actual test data for real data
            '1 use the general_setup_id from above to generate a dataset of table q_belmemex_emax_general_setup_data
            Dim ds As DataSet = getEmaxGeneralSetUp(atd)
            If Not ds Is Nothing Then
                atd.demod.dsDemodSpectrumData = ds
                Dim first As Boolean = True
                '2 create a dataset of the q_belmemex_spa_spectrum_data table
                Dim rows() As DataRow = atd.demod.dsDemodSpectrumData.Tables("DemodSpectrumData").Select("", "ref_id Asc")
                Dim row As DataRow
                For Each row In rows

                    Dim y_data_db() As Single = Nothing
                    Dim current_data() As Single = Nothing
                    Dim x_pt_data(,) As Single = Nothing ' xpoint data, to create graph


                    Dim data_double() As Double

                    Dim x_data() As Single = Nothing

                    Dim load_var As Single
                    Dim max_load_var As Single
                    Dim current_rms As Single
                    Dim pct_fla As Single

                    ' The same raw data is converted for every range row; only the range passed to
                    ' CalcDataSpectrum differs.
                    If (atd.demod.rawData.GetType() Is GetType(Integer())) Then

                        Dim tmpData(atd.demod.rawData.Length - 1) As Double
                        Dim i As Integer
                        Dim upperBounds As Integer = atd.demod.rawData.Length - 1

                        For i = 0 To upperBounds

                            tmpData(i) = Convert.ToDouble(atd.demod.rawData(i))

                        Next

                        data_double = tmpData

                    ElseIf (atd.demod.rawData.GetType Is GetType(Double())) Then

                        ' The copy keeps rawData unchanged by whatever CalcDataSpectrum does to
                        ' data_double.
                        data_double = atd.demod.rawData.Clone

                    End If


                    Dim savedScaleFactorA As Double = atd.demod.CurrentScaleFactorA

                    If eac_test Then
                        ' For an EAC test, the scale factor passed to the spectrum calculation is
                        ' 0.
                        savedScaleFactorA = 0
                    End If

                    If (False = DemodCalculations.CalcDataSpectrum(atd, row("range"), data_double, savedScaleFactorA, atd.demod.SampFreqFactor, x_data, current_data, load_var, max_load_var, atd.com.m_NPFLA, pct_fla, current_rms)) Then Return False


                    XPointDataBuilder.Demod(x_data, x_pt_data, row("range"), atd.demod.SampFreqFactor, atd.demod.SampFreq)


                    If (Not ConvertArrayToDecibelVC(x_data, y_data_db)) Then Return False

                    ' Load, PctFLA and RMS values come only from the first row (lowest ref_id). A
                    ' StartWith row replaces only the displayed data.
                    If first Then
                        'have one set of x-point data for the model to derive the data, it is stored in DemodData 
                        'because of momory constraints
                        'these defaults will be overridden when they are equal to the value in General Setup
                        atd.demod.PctFLA = pct_fla
                        atd.demod.LoadVar = load_var
                        atd.demod.MaxLoadVar = max_load_var
                        atd.demod.m_xPointData = x_pt_data
                        atd.demod.DemodData = x_data
                        atd.demod.CurrentData = current_data
                        atd.demod.dbDemodData = y_data_db

                        atd.demod.CurrentRMS_1 = current_rms
                        atd.demod.Range = row("range")
                        atd.demod.RangeRefID = row("ref_id")

                        first = False
                    End If
                    If already_shown = False Then

                        If (row("StartWith") = 1) Then
                            atd.demod.m_xPointData = x_pt_data
                            atd.demod.DemodData = x_data
                            atd.demod.dbDemodData = y_data_db
                            atd.demod.CurrentData = current_data

                            atd.demod.RangeRefID = row("ref_id")
                            atd.demod.Range = row("range")

                            already_shown = True
                        End If
                    End If
                    row("data") = x_data
                    row("dBdata") = y_data_db
                    row("xPointData") = x_pt_data
                    row("currentData") = current_data
                Next


                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The exception is not rethrown, so the function returns its default, False.
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Function
    Private Function GetMaxMinYPoints(ByVal c1_chart As C1Chart) As Double()
        Dim max_min(1) As Double
        max_min(0) = 0
        max_min(1) = 0

        For Each cg As ChartGroup In c1_chart.ChartGroups.ChartGroupsCollection
            For Each cs As ChartDataSeries In cg.ChartData.SeriesList

                max_min(0) = Math.Max(max_min(0), cs.MaxY)
                max_min(1) = Math.Max(max_min(1), cs.MinY)
            Next
        Next
        Return max_min
    End Function
    Public Sub LoadBandAlarms(ByRef c1_chart As C1Chart, Optional ByVal grid_alarms_fp_spread As FpSpread = Nothing)
        _bandAlarms.LoadIntoChart(c1_chart, grid_alarms_fp_spread)
    End Sub
    Public Function loadPeaks(ByRef c1_chart As C1Chart, Optional ByRef grid_alarms_fp_spread As FpSpread = Nothing) As Boolean
        'put the peaks into the spectrum alarm grid on the frmspectralcalibration.vb
        Dim i As Integer

        Dim PeakFreq As Double
        Dim PeakLevel As Double

        Dim rows() As DataRow = Nothing

        'convert it to either Hz or CPM first before loading into the spectrum grid
        Dim ColNumber As Integer
        Dim max_amplitude As Single
        Dim alert_max_amplitude As Single
        Dim freq_display_option As Short = 1 'Hz
        ' Frequencies are shown in cpm (×60) in RMS speed mode and in Hz otherwise.
        If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_RMS Then
            freq_display_option = 60 'cpm
        End If
        If _chartingObj Is Nothing Then
            _chartingObj = References.GetComponentRef("Charting")
        End If

        ' Labels are cleared first, so peaks from an earlier range or mode are not left on the
        ' chart.
        c1_chart.ChartLabels.LabelsCollection.Clear()

        'table name actualTable is the version that contains the info that spectralCalibration grid needs for the peaks.
        Dim dsBandAlarms As DataSet = atd.demod.dsBandAlarms
        Try
            ' The rows are selected from a copy, so clearing Tables(0) below cannot remove them
            ' even if it is the same table.
            Dim actTable As DataTable = dsBandAlarms.Tables("actualTable").Copy
            Dim actArray() As DataRow = actTable.Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC")
            dsBandAlarms.Tables(0).Clear()
            Dim i1 As Integer

            'fill for each visible row, calling regular table row 0 because that is the one charting uses.
            For i1 = 0 To actArray.Length - 1
                dsBandAlarms.Tables(0).ImportRow(actArray(i1))
                ' Visible rows are renumbered 1..n in their existing order, so grid columns match
                ' LCOrderSeq.
                dsBandAlarms.Tables(0).Rows(i1)("LCOrderSeq") = i1 + 1
            Next

            'replace original rows collection with the visible "actualTable" only
            rows = dsBandAlarms.Tables(0).Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC")
        Catch ex As System.Exception
            Debug.DisplayError(ex)
            Return False
        End Try

        For i = 0 To rows.GetUpperBound(0)
            ' ColNumber is incremented before use, so peaks fill grid columns 1..n; row 5 holds
            ' the level and row 6 the frequency.
            ColNumber = ColNumber + 1
            Select Case atd.demod.Spec.PlotMode
                Case atd.demod.Spec.LinearPlot

                    PeakFreq = rows(i)("PeakFreq")
                    PeakLevel = rows(i)("PeakLevel")

                Case atd.demod.Spec.dBPlot

                    PeakFreq = rows(i)("dBPeakFreq")
                    PeakLevel = rows(i)("dBPeakLevel")

            End Select

            _chartingObj.AddLabel(c1_chart, atd.demod.Spec.chGroup_Prm, ColNumber, ColNumber, "x", rows(i)("BandName"), CType(9, LabelCompassEnum), CType(5, AlignImageEnum), RotationEnum.Rotate0, Color.Blue, False, AttachMethodEnum.DataCoordinate, PeakFreq * freq_display_option, PeakLevel)

            Dim new_color As Integer = General.convertRGBStringToInteger("255,255,255")
            Select Case atd.demod.Spec.PlotMode
                Case atd.demod.Spec.LinearPlot
                    max_amplitude = rows(i)("max_amplitude")
                    alert_max_amplitude = rows(i)("alert_max_amplitude")
                Case atd.demod.Spec.dBPlot

                    ' In dB plot mode the limits are converted with factor 20, so they compare
                    ' with dB peak levels.
                    max_amplitude = ConvertToDecibelVC(rows(i)("max_amplitude"), 20)
                    alert_max_amplitude = ConvertToDecibelVC(rows(i)("alert_max_amplitude"), 20)
            End Select

            new_color = 0
            If Not grid_alarms_fp_spread Is Nothing Then
                Dim currentCell = grid_alarms_fp_spread.Sheets(0).Cells(5, ColNumber)
                currentCell.ForeColor = System.Drawing.Color.Black
                If (currentCell.Font Is Nothing) Then
                    currentCell.Font = Control.DefaultFont
                End If
                currentCell.Font = New Font(currentCell.Font, FontStyle.Regular)


                ' The back colour and font are reset first, so colours from an earlier load do not
                ' remain on a peak that is now below its limits.
                grid_alarms_fp_spread.Sheets(0).Cells(5, ColNumber).BackColor = Nothing
                ' A threshold of 0 disables that check.
                If Not rows(i)("alert_max_amplitude") = 0 Then
                    If PeakLevel > alert_max_amplitude Then
                        new_color = General.convertRGBStringToInteger(rows(i)("alert_color"))


                        currentCell.ForeColor = System.Drawing.Color.Black
                        currentCell.Font = New Font(currentCell.Font, FontStyle.Bold)


                    End If
                End If
                ' The alarm check runs after the alert check, so a peak over both limits ends with
                ' the alarm colour and white text.
                If Not rows(i)("max_amplitude") = 0 Then
                    If PeakLevel > max_amplitude Then
                        new_color = General.convertRGBStringToInteger(rows(i)("alarm_color"))


                        currentCell.ForeColor = System.Drawing.Color.White
                        currentCell.Font = New Font(currentCell.Font, FontStyle.Bold)


                    End If
                End If

                grid_alarms_fp_spread.Sheets(0).Cells(5, ColNumber).Text = Format(PeakLevel, "0.####")
                grid_alarms_fp_spread.Sheets(0).Cells(6, ColNumber).Text = Format(PeakFreq * freq_display_option, "0.####")

                ' new_color 0 means neither limit was exceeded, so the cell keeps no back colour.
                If Not new_color = 0 Then
                    grid_alarms_fp_spread.Sheets(0).Cells(5, ColNumber).BackColor = ColorTranslator.FromWin32(new_color)
                End If
            End If
        Next
        Return True
    End Function
    Public Function ChangeDisplayPosition(ByRef new_row As DataRow) As Boolean
        Try
            Dim OrderingSeq As String = new_row("Ordering_Seq")
            Dim newORDD As String = new_row("LCOrderSeq")
            Dim dsDD As DataSet
            ' An unsaved test keeps its alarm register in the template dataset, so that copy must
            ' be renumbered instead of the saved one.
            If atd.com.m_IsTestSaved = False Then
                dsDD = atd.com.m_TestDataTemplate
            Else
                dsDD = atd.com.m_TestDataDataSet
            End If

            ' Rows with LCOrderSeq above defaultBandAlarmCount are the user-visible alarms being
            ' reordered.
            Dim current_visible_rows() As DataRow = atd.demod.dsBandAlarms.Tables("BandAlarms").Select("LCOrderSeq>'" & atd.demod.defaultBandAlarmCount & "'", "LCOrderSeq Desc")
            Dim i As Int16
            ' Only the first gap (Case 0) or duplicate (Case 2) is repaired, and then the loop
            ' exits.
            For i = atd.demod.defaultBandAlarmCount To current_visible_rows.Length + atd.demod.defaultBandAlarmCount
                Dim rows() As DataRow = atd.demod.dsBandAlarms.Tables("BandAlarms").Select("LCOrderSeq='" & i & "'", "LCOrderSeq Desc")
                Select Case rows.Length
                    Case 0
                        Dim ii As Int16
                        ' At the first gap, later rows move down by one until the new position
                        ' newORDD is reached. The saved alarm register moves with them.
                        For ii = i To current_visible_rows.Length + atd.demod.defaultBandAlarmCount
                            rows = atd.demod.dsBandAlarms.Tables("BandAlarms").Select("LCOrderSeq='" & ii & "' AND Ordering_Seq<>'" & OrderingSeq & "'", "LCOrderSeq Desc")
                            Dim rows_saved() As DataRow = dsDD.Tables("q_belmemex_spa_alarm_reg").Select("lc_display_ordering_seq='" & ii & "' AND Ordering_Seq<>'" & OrderingSeq & "' AND rstat_type_code<>'0'", "lc_display_ordering_seq Desc")

                            If rows.Length > 0 Then
                                rows(0)("LCOrderSeq") = rows(0)("LCOrderSeq") - 1
                                rows_saved(0)("lc_display_ordering_seq") = rows_saved(0)("lc_display_ordering_seq") - 1

                                If ii = newORDD Then
                                    Exit For
                                End If
                            End If
                        Next
                        Exit For
                    Case 2
                        Dim iii As Int16
                        For iii = i To current_visible_rows.Length + atd.demod.defaultBandAlarmCount
                            rows = atd.demod.dsBandAlarms.Tables("BandAlarms").Select("LCOrderSeq='" & iii & "' AND Ordering_Seq<>'" & OrderingSeq & "'", "LCOrderSeq Desc")
                            If rows.Length = 0 Then
                                Exit For
                            End If
                        Next
                        Dim iv As Int16
                        ' Stepping down from the free slot moves each row up into a slot that has
                        ' already been vacated. Moved rows skip the row given as new_row, and the
                        ' saved alarm register is kept in step.
                        For iv = iii - 1 To i Step -1
                            rows = atd.demod.dsBandAlarms.Tables("BandAlarms").Select("LCOrderSeq='" & iv & "' AND Ordering_Seq<>'" & OrderingSeq & "'", "LCOrderSeq Desc")
                            Dim rows_saved() As DataRow = dsDD.Tables("q_belmemex_spa_alarm_reg").Select("lc_display_ordering_seq='" & iv & "' AND Ordering_Seq<>'" & OrderingSeq & "' AND rstat_type_code<>'0'", "lc_display_ordering_seq Desc")
                            If rows.Length > 0 Then
                                rows(0)("LCOrderSeq") = rows(0)("LCOrderSeq") + 1
                                rows_saved(0)("lc_display_ordering_seq") = rows_saved(0)("lc_display_ordering_seq") + 1
                            End If
                        Next
                        Exit For
                End Select
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try

    End Function
    Public Function ChangePlotType(ByVal c1_chart As C1Chart) As Boolean
        Dim speed_ind_x_points As ChartDataSeries
        Dim speed_ind_y_points As ChartDataSeries

        Dim chart_series_col_prm As ChartDataSeriesCollection
        Dim chart_series_col_sec As ChartDataSeriesCollection

        Dim primaryAxis As Axis
        Dim secondaryAxis As Axis


        Dim secondary_min As Double
        Dim secondary_max As Double
        Dim max_y As Double
        Try
            ' Series 1 is the vertical speed marker and series 2 the horizontal one; each uses two
            ' points.
            speed_ind_x_points = c1_chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(1)
            speed_ind_y_points = c1_chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(2)

            chart_series_col_prm = c1_chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList
            chart_series_col_sec = c1_chart.ChartGroups(atd.demod.Spec.chGroup_Sec).ChartData.SeriesList

            ' Axis indexes are the chart group index plus one.
            primaryAxis = c1_chart.ChartArea.Axes(atd.demod.Spec.chGroup_Prm + 1)
            secondaryAxis = c1_chart.ChartArea.Axes(atd.demod.Spec.chGroup_Sec + 1)

            'Chart dB/Ampl in chart group (1)
            'change this back to correct scale
            If chart_series_col_sec.Count > 0 Then
                secondary_max = chart_series_col_sec.Item(0).MaxY
                secondary_min = chart_series_col_sec.Item(0).MinY
            End If

            If (atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot) Then
                max_y = chart_series_col_prm.Item(0).MaxY
                If max_y < secondary_max Then
                    max_y = secondary_max
                End If
                ' Linear mode gives both axes the same scale from 0 with 10% headroom; a maximum
                ' of 2.0 gives 2.2.
                primaryAxis.Max = max_y + max_y * 0.1
                secondaryAxis.Max = max_y + max_y * 0.1
                primaryAxis.Min = 0
                secondaryAxis.Min = 0
            Else
                primaryAxis.AutoMax = True
                primaryAxis.AutoMin = True
                secondaryAxis.AutoMin = True
                secondaryAxis.AutoMax = True
            End If
            'remember that these values were stored/saved in the database in the first xverify routine so they are reset

            If atd.demod.Spec.spSpeedFq = 0 Then
                ' When no spectrum speed frequency is set, the speed marker goes to mid-range; a
                ' range of 200 puts it at 100.
                speed_ind_x_points.X(0) = atd.demod.Range / 2
            Else
                speed_ind_x_points.X(0) = atd.demod.Spec.spSpeedFq
            End If

            speed_ind_x_points.X(1) = CType(speed_ind_x_points.X(0), Single)
            speed_ind_x_points.Y(0) = CSng(chart_series_col_prm.Item(0).MinY)
            speed_ind_x_points.Y(1) = CSng(chart_series_col_prm.Item(0).MaxY)

            speed_ind_y_points.X(0) = CSng(chart_series_col_prm.Item(0).MinX)
            speed_ind_y_points.X(1) = CSng(chart_series_col_prm.Item(0).MaxX)
            ' The horizontal marker is placed halfway between MinY and MaxY; -80 and 0 give -40.
            speed_ind_y_points.Y(0) = CSng(chart_series_col_prm.Item(0).MaxY - ((chart_series_col_prm.Item(0).MaxY - chart_series_col_prm.Item(0).MinY) / 2))
            speed_ind_y_points.Y(1) = CType(speed_ind_y_points.Y(0), Single)

            If _chartingObj Is Nothing Then
                _chartingObj = References.GetComponentRef("Charting")
            End If

            _chartingObj.SetAxisAnnoFormat(c1_chart.ChartArea.AxisX)
            _chartingObj.SetAxisAnnoFormat(primaryAxis)

            ' The zoom level is reset before zooming, so the new plot type starts fully zoomed
            ' out.
            atd.demod.Spec.ScaleIndex = 0

            _chartingObj.ChartZoom(c1_chart.ChartArea.AxisX, c1_chart.ChartGroups(atd.demod.Spec.chGroup_Prm), atd.demod.Spec.ScaleIndex)

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function UserVerifySpeed(ByVal incoming_obj As Object) As Single
        Dim speed_noise_out As Double
        Dim pole_noise_out As Double

        Try
            Dim ne As EmaxCalculations = New EmaxCalculations
            Dim speedverify As Short = -1

            'These are all of the new speed points offered 
            Dim ns As Single = atd.demod.Speed        '...(atd.demod.Spec.Speed_RMS) in RMS or freq in Hz, depending on speedMode
            Dim s1000fq As Single = atd.demod.Spec.fpSpeed           'Hz
            Dim sp1000fq As Single = atd.demod.Spec.spSpeedFq

            Dim sp As Single = atd.demod.Spec.calcPolePassFreq       'Hz
            Dim sspk As Single = atd.demod.Spec.spSpeedPk             'dB, spectrum, pp
            Dim s1000pk As Single = atd.demod.Spec.fpSpeedPk          'dB, spectrum, pp
            Dim snapk As Single
            Dim nlsf As Single

            Dim calculated_verified_speed As Single

            ' Noise is averaged over ±1 Hz around each frequency. A peak of -40 dB over noise of
            ' -60 dB gives a 20 dB margin, which passes the 15 dB test.
            snapk = ne.NoiseLvlAverage(atd, sp1000fq - 1, sp1000fq + 1, speed_noise_out)
            calculated_verified_speed = ns
            ' At a pole-pass frequency of 1 Hz or less, the window starts at 0, so its lower bound
            ' never goes negative.
            If sp > 1.0 Then
                nlsf = ne.NoiseLvlAverage(atd, sp - 1, sp + 1, pole_noise_out)
            Else
                nlsf = ne.NoiseLvlAverage(atd, 0, sp + 1, pole_noise_out)
            End If

            ' An exact 15 dB margin counts as neither above nor below, so it sets no verdict here.
            If sspk - snapk < 15 And s1000pk - nlsf < 15 Then
                speedverify = 0
            End If
            If sp < 0 Then
                speedverify = 0
            End If
            If speedverify < 0 And sspk - snapk > 15 Then
                speedverify = 1
            End If
            If speedverify < 0 And s1000pk - nlsf > 15 Then
                speedverify = 2
            End If
            ' When both peaks clear 15 dB, the verdict returns to -1 even if the pole-pass
            ' frequency is negative.
            If sspk - snapk > 15 And s1000pk - nlsf > 15 Then
                speedverify = -1
            End If

            Dim asset_class_id As Integer = AssetClassCheck.GetAssetClassId(References.Pdo, CInt(atd.com.m_as_type_code))
            ' For asset class 3 no dialog is shown, and because speedverify is not -1 the speed is
            ' not saved either; the spectrum speed is still returned.
            If speedverify > -1 And Not (asset_class_id = 3) Then
                'if speed is unverified due to fluctuation
                'return a curious dialog to the user to select the speeds to use

                'Show Warning letting user verify speed

                Dim SpeedQuestion As New FormDemodAutoSpeedWarning
                'this routine sets some variables for us, so we can know
                'if this routine ran
                SpeedQuestion.SetActiveTestData = atd

                SpeedQuestion.FormInitialize(speedverify)
                If incoming_obj Is Nothing Then
                    SpeedQuestion.ShowDialog()
                Else
                    SpeedQuestion.ShowDialog(incoming_obj)
                End If
                If SpeedQuestion.SelectedSpeed = SpeedSelect.Spectrum Then
                    If atd.demod.Speed_lc_status = 0 Then
                        calculated_verified_speed = ns
                    Else
                        calculated_verified_speed = atd.demod.Spec.MechanicalSpeed
                    End If
                ElseIf SpeedQuestion.SelectedSpeed = SpeedSelect.UserInput Then
                    calculated_verified_speed = s1000fq
                Else
                    Debug.WriteLine("There was no speed selected for the demod, should be TBD")
                    ' A speed of 0 is passed to SaveSpeed, which skips it.
                    calculated_verified_speed = 0
                End If

                SaveSpeed(calculated_verified_speed)
                SpeedQuestion = Nothing
            ElseIf speedverify = -1 Then
                SaveSpeed(calculated_verified_speed)
            End If
            Return calculated_verified_speed

        Catch ex As Exception

            Debug.DisplayError(ex, "Empty Exception Handler")
            ' -1 marks failure to the caller and is never saved.
            Return -1

        End Try
    End Function
    Private Sub SaveSpeed(ByVal incoming_speed As Single)

        'Itterate the formlist  to find the grand uncle

        'this is instance 0, Generic Screens, or Asset > Settings

        'we want the reflux_summary_form, which is position 1 of the instance list
        '+++++++++++
        If incoming_speed > 0 Then 'don't save '-1' or '0'
            If atd.com.FormList(0, 1) IsNot Nothing Then
                'we found it!
                'Use late binding to call the routine that performs the "SaveTheNewSpeed"
                'task
                atd.com.FormList(0, 1).SaveTheNewSpeed(incoming_speed)
            Else
                'debug print the missing link
                Debug.WriteLine("Formlist is null, cant save the new speed from demod")
            End If
        End If
    End Sub
    Public Function AutoVerifySpeed(ByVal active_test_data As ActiveTestData, ByRef forward_speed As Single) As Boolean
        Try
            Dim answer As SpeedVerification = VerifySpeed(active_test_data, forward_speed)
            ' Only TooNoisy, an exception or an unmatched result yields False; Nothing from a
            ' Boolean function is False.
            Select Case answer
                Case SpeedVerification.Good
                    Return True
                Case SpeedVerification.TooNoisy
                    Return False
                Case SpeedVerification.NotEnoughPeakyness
                    Return True
                Case SpeedVerification.GoodWithSpecTooNoisy
                    Return True
                Case Else
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return Nothing
        End Try
    End Function

    Public Function VerifySpeed(ByVal active_test_data As ActiveTestData, ByRef forward_speed As Single) As SpeedVerification
        Dim speed_noise_out As Double
        Dim pole_noise_out As Double
        Try
            Dim ne As EmaxCalculations = New EmaxCalculations

            Dim ns As Single = active_test_data.demod.Speed

            Dim s1000fq As Single = active_test_data.demod.Spec.fpSpeed     'Hz

            Dim sp As Single = active_test_data.demod.Spec.calcPolePassFreq   'Hz
            Dim sspk As Single = active_test_data.demod.Spec.spSpeedPk        'dB, spectrum, pp
            Dim s1000pk As Single = active_test_data.demod.Spec.fpSpeedPk     'dB, spectrum, pp

            Dim sp_width As Single = active_test_data.demod.Spec.spSpeedFq

            Dim snapk As Single
            Dim nlsf As Single


            '       Pole Pass too noisy(RPM too noisy)
            '       NP too noisy - pp < 15 dB(RPM too noisy)
            '       pp< 15 dB - Not enough peakyness
            '       Spec too noisy-
            '           RPM too noisy
            snapk = ne.NoiseLvlAverage(active_test_data, sp_width - 1, sp_width + 1, speed_noise_out)
            ' forward_speed keeps the spectrum speed unless only the fpSpeed peak clears 15 dB.
            forward_speed = ns
            If sp > 1.0 Then
                nlsf = ne.NoiseLvlAverage(active_test_data, sp - 1, sp + 1, pole_noise_out)
            Else
                nlsf = ne.NoiseLvlAverage(active_test_data, 0, sp + 1, pole_noise_out)
            End If

            'if Spectrum speed(highest peak around speed freq) is Good
            'and 1000 speed is good = okay to go no flags
            If sspk - snapk > 15 And s1000pk - nlsf > 15 Then
                Return SpeedVerification.Good
            End If
            'if (spectrum too noisy and 1000 too noisy) 
            'And (no speed freq), set flag to not continue 
            If sspk - snapk < 15 And s1000pk - nlsf < 15 Then
                Return SpeedVerification.TooNoisy
            End If

            'pp < 15 dB
            'Not enough peakyness
            If sspk - snapk > 15 Then
                Return SpeedVerification.NotEnoughPeakyness
            End If

            If s1000pk - nlsf > 15 Then
                forward_speed = s1000fq
                Return SpeedVerification.GoodWithSpecTooNoisy
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
        ' An exact 15 dB margin on either peak can reach this point, as can an exception.
        Return SpeedVerification.TooNoisy
    End Function
    Public Function ChangeSpeedMode(ByVal display_type As Byte, ByVal c_line_data_series As ChartDataSeries, ByVal c_v_line_data_Series As ChartDataSeries) As Boolean
        Try
            ' If the requested mode is already current, nothing changes and the function returns
            ' its default, False.
            If Not display_type = atd.demod.Spec.Speed_CurrentMode Then
                Dim tmp_array As System.Array = atd.demod.m_xPointData
                Dim index As Long
                Dim freq_display_option As Short = 1 'Hz
                Dim old_index As Long = 0
                If display_type = atd.demod.Spec.SpeedMode_RMS Then
                    freq_display_option = 60 'cpm
                End If

                For index = 0 To tmp_array.GetUpperBound(1)
                    ' The comparison runs before X(index) is rewritten, so the marker is matched
                    ' against the old-unit values. Because old_index 0 also means "not found yet",
                    ' both a marker at the first point and one past the last point end at index 0.
                    If (c_v_line_data_Series.X(0) <= c_line_data_series.X(index)) And (old_index = 0) Then
                        old_index = index
                    End If
                    ' Row 0 of m_xPointData is in Hz; the factor 60 turns it into cpm, so 29.5 Hz
                    ' becomes 1770.
                    c_line_data_series.X(index) = tmp_array(0, index) * freq_display_option
                Next
                c_v_line_data_Series.X(0) = c_line_data_series.X(old_index)
                c_v_line_data_Series.X(1) = c_line_data_series.X(old_index)
                atd.demod.Spec.Speed_CurrentMode = display_type
                Return True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Function
    Public Function RangeSwapCheckSpeedMode(ByVal c_line_data_series As ChartDataSeries, ByVal c_v_line_data_Series As ChartDataSeries) As Boolean
        Try
            ' In Hz mode nothing is rescaled and the function returns its default, False.
            If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_RMS Then
                Dim tmp_array As System.Array = atd.demod.m_xPointData
                Dim freq_display_option As Short = 60 'cmp
                Dim index As Long
                Dim old_index As Long = -1
                For index = 0 To tmp_array.GetUpperBound(1)
                    c_line_data_series.X(index) = tmp_array(0, index) * freq_display_option
                    ' X(index) is rewritten before the comparison here, so the marker position is
                    ' matched against the new cpm values.
                    If (c_v_line_data_Series.X(0) <= c_line_data_series.X(index)) And (old_index = -1) Then
                        old_index = index
                    End If
                Next
                ' If no point reaches the marker, it goes to the middle; an upper bound of 1023
                ' gives 511.5, which VB rounds to 512 when storing it as Long.
                If old_index = -1 Then
                    old_index = tmp_array.GetUpperBound(1) / 2 'by default in middle
                End If
                c_v_line_data_Series.X(0) = c_line_data_series.X(old_index)
                c_v_line_data_Series.X(1) = c_line_data_series.X(old_index)
                Return True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Function
End Class

End Namespace

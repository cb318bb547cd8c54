' Reads a configuration file into a DataSet through Utility.LoadFile and copies values from the
' first row of named tables onto offline settings objects. Every value passes through
' MultiLang.ParseNumberToInvariantCulture before it is assigned. LoadDischargeProperties fills
' only the discharge settings, on the Offline object of the run given to the constructor.
' LoadConfigurationFile fills a caller-supplied object from many tables and does not use the
' stored run. Both methods wrap any failure in a plain Exception whose message begins with a fixed
' prefix.
Imports belmemex.util

Public Class ModularConfigurationFileLoader

    ''' <summary>
    ''' Set once by the constructor and never Nothing afterwards; only LoadDischargeProperties reads
    ''' it.
    ''' </summary>
    Private _mciRun As ClsMCIRun

    Public Sub New(ByRef mciRun As ClsMCIRun)
        ' Rejecting Nothing here lets LoadDischargeProperties dereference _mciRun.Offline without
        ' its own check.
        If mciRun IsNot Nothing Then
            _mciRun = mciRun
        Else
            Throw New ArgumentNullException("MCIRun cannot be null in Configuration File Loader")
        End If

    End Sub

    ''' <summary>
    ''' Loads discharge properties for SaveDischargeProperites
    ''' without loading everything else from the file
    ''' </summary>
    ''' <param name="configFilePath">Path of configuration file</param>
    Public Sub LoadDischargeProperties(configFilePath As String)
        Try
            ' A new DataSet on each call keeps tables from an earlier load out of this one.
            Dim fileDs As New DataSet
            Utility.LoadFile(configFilePath, fileDs)

            ' Only the first returned row is read. If the table is missing, Tables returns Nothing
            ' and Select throws; if it has no rows, dRow(0) throws. Either way control goes to the
            ' Catch below.
            Dim dRow() = fileDs.Tables("Voltage_Discharge").[Select]("")
            ' Assignments run one at a time, so a failure at a later column leaves the earlier
            ' Offline properties already overwritten. Flags such as
            ' UseDeEnergizedVoltageCheckForPreTest go through the same numeric parser as the
            ' limits.
            _mciRun.Offline.PrePITestDischarge = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PrePITestDischarge"))
            _mciRun.Offline.PreStepVoltageTestDischarge = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PreStepVoltageTestDischarge"))
            _mciRun.Offline.UseDeEnergizedVoltageCheckForPreTest = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseDeEnergizedVoltageCheckForPreTest"))

            _mciRun.Offline.DeEnergizedCheckAcLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DeEnergizedCheckAcLimit"))

            _mciRun.Offline.MceVoltageCheckLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MceVoltageCheckLimit"))
            _mciRun.Offline.RtgVoltageCheckLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RtgVoltageCheckLimit"))
            _mciRun.Offline.VoltageCheckTimeOut = MultiLang.ParseNumberToInvariantCulture(dRow(0)("VoltageCheckTimeOut"))

            _mciRun.Offline.ShortingResistorVoltageLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ShortingResistorVoltageLimit"))
            _mciRun.Offline.DielectricDischargeVoltageLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DielectricDischargeVoltageLimit"))

            _mciRun.Offline.TransientShortingTime = MultiLang.ParseNumberToInvariantCulture(dRow(0)("TransientShortingTime"))
            _mciRun.Offline.MinimumNumberOfDataPoints = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MinimumNumberOfDataPoints"))
            _mciRun.Offline.RSquaredLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RSquaredLimit"))
            _mciRun.Offline.SlopeLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("SlopeLimit"))

            ' This method reads 14 columns. LoadConfigurationFile also reads
            ' UseRtgForDeEnergizedCheck, RtgInducedVoltageCheckLimit, ShowVoltageStatusForm and
            ' PreDischargeDeEnergizeOn from the same table, and this method leaves those
            ' untouched.
            _mciRun.Offline.RtgInducedVoltageCheckOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RtgInducedVoltageCheckOn"))

        Catch ex As Exception
            ' Debug.WriteLine runs only in builds with the DEBUG symbol defined, so release builds
            ' keep no record of the path or stack.
            Debug.WriteLine("Possibly missing/corrupted the following file: " & configFilePath)
            Debug.WriteLine(ex.StackTrace)
            ' Callers get a plain Exception carrying only the inner message after the prefix. The
            ' inner exception is not attached, so its type and stack are visible only in the debug
            ' output above.
            Throw New Exception("Failed to get the discharge properties: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' offLine is typed Object, so every property and member below is resolved by late binding at
    ''' run time. A member name the target lacks throws on that line and lands in the Catch, after
    ''' the earlier tables have already been applied.
    ''' </summary>
    Public Sub LoadConfigurationFile(filePath As String, ByRef offLine As Object)
        Try
            Dim fileDs As New DataSet

            Utility.LoadFile(filePath, fileDs)

            ' Each table follows the same pattern: the first row is read, and a missing table or
            ' empty table throws.
            Dim dRow() = fileDs.Tables("MCE_Lead_Check").[Select]("")
            offLine.MinimumLeadCheckImpedance = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MinimumLeadCheckImpedance"))
            offLine.MaximumLeadCheckImpedance = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MaximumLeadCheckImpedance"))

            dRow = fileDs.Tables("MCE_Get_Voltage_External_Zero").[Select]("")
            offLine.CapacitanceDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("CapacitanceDelay"))
            offLine.ResistanceDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ResistanceDelay"))
            offLine.InductanceDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("InductanceDelay"))

            dRow = fileDs.Tables("MCE_Read_LeadCheck").[Select]("")
            offLine.SignalGeneratorFrequency = MultiLang.ParseNumberToInvariantCulture(dRow(0)("SignalGeneratorFrequency"))
            offLine.ExternalPeakResetDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ExternalPeakResetDelay"))
            offLine.ExternalPeakDetectDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ExternalPeakDetectDelay"))
            offLine.ExternalSineResetDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ExternalSineResetDelay"))
            offLine.ExternalSineDetectDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ExternalSineDetectDelay"))

            dRow = fileDs.Tables("MCE_Read_Capacitance").[Select]("")
            ' The three MCE_Read_ tables share column names such as UseStandardStability and
            ' NumberOfSamples. The target property suffix (_C here, _I for inductance, none for
            ' most resistance values) is what keeps them apart.
            offLine.UseStandardStability_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseStandardStability"))
            offLine.NumberOfSamples_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfSamples"))
            offLine.NumberOfRetries_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfRetries"))
            offLine.PercentErrorMax_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PercentErrorMax"))
            offLine.ResetDelay_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ResetDelay"))
            offLine.DetectDelay_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DetectDelay"))
            offLine.RSquaredLimit_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RSquaredLimit_C"))
            offLine.UsePercentSlope_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UsePercentSlope"))
            offLine.SlopeLimit_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("SlopeLimit_C"))
            offLine.NPOL_C = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NPOL_C"))

            ' dRow still holds the MCE_Read_Capacitance row here, so this MagneticDischargeOn
            ' comes from the capacitance table. The resistance table's column of the same name
            ' goes to MagneticDischargeOn_R below.
            offLine.MagneticDischargeOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MagneticDischargeOn"))

            dRow = fileDs.Tables("MCE_Read_Resistance").[Select]("")
            ' Resistance stability settings land on unsuffixed properties, except RSquaredLimit_R,
            ' UsePercentSlope_R, SlopeLimit_R, NPOL_R and the MagneticDischarge values.
            offLine.UseStandardStability = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseStandardStability"))
            offLine.NumberOfSamples = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfSamples"))
            offLine.NumberOfRetries = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfRetries"))
            offLine.PercentErrorMax = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PercentErrorMax"))
            offLine.ResetDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ResetDelay"))
            offLine.DetectDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DetectDelay"))
            offLine.RSquaredLimit_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RSquaredLimit_R"))
            offLine.UsePercentSlope_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UsePercentSlope"))
            offLine.SlopeLimit_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("SlopeLimit_R"))
            offLine.NPOL_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NPOL_R"))

            offLine.MagneticDischargeOn_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MagneticDischargeOn"))
            offLine.MagneticDischargeTime_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MagneticDischargeTime"))

            dRow = fileDs.Tables("MCE_Read_Inductance").[Select]("")
            offLine.UseStandardStability_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseStandardStability"))
            offLine.NumberOfSamples_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfSamples"))
            offLine.NumberOfRetries_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfRetries"))
            offLine.PercentErrorMax_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PercentErrorMax"))
            offLine.ResetDelay_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ResetDelay"))
            offLine.DetectDelay_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DetectDelay"))
            offLine.RSquaredLimit_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RSquaredLimit_I"))
            offLine.UsePercentSlope_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UsePercentSlope"))
            offLine.SlopeLimit_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("SlopeLimit_I"))
            offLine.NPOL_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NPOL_I"))

            'LCR
            dRow = fileDs.Tables("MCE_Capacitance").[Select]("")
            offLine.PSeriesPowerMatchingOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PSeriesPowerMatchingOn"))
            offLine.PSeriesCapacitanceLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PSeriesCapacitanceLimit"))
            offLine.MSeriesCapacitanceLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MSeriesCapacitanceLimit"))

            dRow = fileDs.Tables("MCE_Resistance").[Select]("")
            ' The column UseThreeToOne exists in both MCE_Resistance and MCE_Inductance and feeds
            ' two different properties. UseUngroundedRouting likewise goes to
            ' UseUngroundedRouting_R here and to the unsuffixed property from MCE_Inductance.
            offLine.UseThreeToOneResistance = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseThreeToOne"))
            offLine.UseUngroundedRouting_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseUngroundedRouting"))
            offLine.UseRelativeZero_R = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseRelativeZero"))
            offLine.MinimumVoltage = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MinimumVoltage"))
            offLine.MaximumVoltage = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MaximumVoltage"))
            offLine.UseCurrentRangeDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseCurrentRangeDelay"))

            ' CurrentRangeDelay is invoked with an index and a value rather than assigned. Indexes
            ' 0 to 3 take the _1mA, _2mA, _40mA and _1A columns in that order, so reordering these
            ' lines changes which slot receives which delay.
            offLine.CurrentRangeDelay(0, MultiLang.ParseNumberToInvariantCulture(dRow(0)("_1mA_Delay")))
            offLine.CurrentRangeDelay(1, MultiLang.ParseNumberToInvariantCulture(dRow(0)("_2mA_Delay")))
            offLine.CurrentRangeDelay(2, MultiLang.ParseNumberToInvariantCulture(dRow(0)("_40mA_Delay")))
            offLine.CurrentRangeDelay(3, MultiLang.ParseNumberToInvariantCulture(dRow(0)("_1A_Delay")))

            dRow = fileDs.Tables("MCE_Inductance").[Select]("")
            offLine.UseThreeToOneInductance = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseThreeToOne"))
            offLine.UseImpedanceCorrection = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseImpedanceCorrection"))
            offLine.UseUngroundedRouting = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseUngroundedRouting"))
            offLine.UseRelativeZero_I = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseRelativeZero"))
            offLine.LowFrequency = MultiLang.ParseNumberToInvariantCulture(dRow(0)("LowFrequency"))
            offLine.HighFrequency = MultiLang.ParseNumberToInvariantCulture(dRow(0)("HighFrequency"))

            ' Voltage_Discharge is read again with 18 columns, a superset of the 14 that
            ' LoadDischargeProperties reads.
            dRow = fileDs.Tables("Voltage_Discharge").[Select]("")
            offLine.PrePITestDischarge = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PrePITestDischarge"))

            offLine.PreStepVoltageTestDischarge = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PreStepVoltageTestDischarge"))
            offLine.UseDeEnergizedVoltageCheckForPreTest = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseDeEnergizedVoltageCheckForPreTest"))
            offLine.UseRtgForDeEnergizedCheck = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseRtgForDeEnergizedCheck"))
            offLine.DeEnergizedCheckAcLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DeEnergizedCheckAcLimit"))
            offLine.MceVoltageCheckLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MceVoltageCheckLimit"))
            offLine.RtgVoltageCheckLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RtgVoltageCheckLimit"))
            offLine.VoltageCheckTimeOut = MultiLang.ParseNumberToInvariantCulture(dRow(0)("VoltageCheckTimeOut"))
            offLine.ShortingResistorVoltageLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ShortingResistorVoltageLimit"))
            offLine.DielectricDischargeVoltageLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("DielectricDischargeVoltageLimit"))
            offLine.TransientShortingTime = MultiLang.ParseNumberToInvariantCulture(dRow(0)("TransientShortingTime"))
            offLine.MinimumNumberOfDataPoints = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MinimumNumberOfDataPoints"))
            ' These unsuffixed RSquaredLimit and SlopeLimit values come from Voltage_Discharge.
            ' They are separate from the _C, _R and _I limits read from the MCE_Read_ tables.
            offLine.RSquaredLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RSquaredLimit"))
            offLine.SlopeLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("SlopeLimit"))
            offLine.RtgInducedVoltageCheckOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RtgInducedVoltageCheckOn"))
            offLine.RtgInducedVoltageCheckLimit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RtgInducedVoltageCheckLimit"))
            offLine.ShowVoltageStatusForm = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ShowVoltageStatusForm"))

            offLine.PreDischargeDeEnergizeOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PreDischargeDeEnergizeOn"))

            ' High_Voltage and PI_Data_Smoothing each supply a single value but still fail the
            ' whole load if absent.
            dRow = fileDs.Tables("High_Voltage").[Select]("")
            offLine.HighVoltageTolerance = MultiLang.ParseNumberToInvariantCulture(dRow(0)("HighVoltageTolerance"))

            dRow = fileDs.Tables("PI_Data_Smoothing").[Select]("")
            offLine.UseDataSmoothing = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseDataSmoothing"))

            dRow = fileDs.Tables("Resistance_To_Ground").[Select]("")
            offLine.UsePolynomialCurveFit = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UsePolynomialCurveFit"))
            offLine.UseContinuousRead = MultiLang.ParseNumberToInvariantCulture(dRow(0)("UseContinuousRead"))
            offLine.ScaleDelay = MultiLang.ParseNumberToInvariantCulture(dRow(0)("ScaleDelay"))

            ' Select without brackets is the same DataTable.Select call used elsewhere.
            dRow = fileDs.Tables("Test_Loop").Select("")
            offLine.MceTestLoopOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MceTestLoopOn"))
            offLine.MceTestLoopSaveOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MceTestLoopSaveOn"))
            offLine.NumberOfMceTestLoops = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfMceTestLoops"))
            offLine.LeadCheckOff = MultiLang.ParseNumberToInvariantCulture(dRow(0)("LeadCheckOff"))

            offLine.MceCapTestLoopOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("MceCapTestLoopOn"))
            offLine.NumberOfCapTestLoops = MultiLang.ParseNumberToInvariantCulture(dRow(0)("NumberOfCapTestLoops"))

            offLine.RtgTestLoopOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("RtgTestLoopOn"))
            offLine.PITestLoopSaveOn = MultiLang.ParseNumberToInvariantCulture(dRow(0)("PITestLoopSaveOn"))
        Catch ex As Exception
            ' Unlike LoadDischargeProperties, nothing is written to debug output here. Only the
            ' prefixed message of the first failure reaches the caller, and any properties set
            ' before it stay set.
            Throw New Exception("Error when loading properties from Setup in MCERun: " + ex.Message)
        End Try
    End Sub
End Class

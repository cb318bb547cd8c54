' Holds one motor asset as nameplate identification plus two AssetValues sets, nameplate and
' measured, and fills in derived fields of those sets in place. RunNameplateCalculations works
' only on the nameplate set. RunMeasuredCalculations and RunStartupCalculations also read
' nameplate values, so the nameplate set should be filled before either is called. The AssetValues
' setters for OutputShaftHP and FullLoadShaftOutput overwrite each other, and some setters throw
' on out-of-range values, so the order of assignments in these methods decides which inputs
' survive. Clone gives an independent copy of all three parts.
Option Explicit On

Imports belmemex.util

Namespace belmemex.costanalysis
'''** Class: AssetInfo
'''** Description: Class encapsulating costanalysisassets fields from the database
'''** Notes:
'''** Modification: New class 06/22/13
Public Class AssetInfo
    Implements ICloneable
    ''' <summary>
    ''' Each AssetInfo starts with its own instances. The fields are public, so callers can replace
    ''' them, and Clone relies on that to attach copies.
    ''' </summary>
    Public NameplateIdentification As New NameplateIdentification
    Public NameplateValues As New AssetValues  ' asset nameplate values, these represent the theoretical values of the nameplate of the asset
    Public MeasuredValues As New AssetValues  ' asset measured values, these represent the theoretical measured values the asset is actually running at, after readings are taken
    ''' Measured Values   
    Private startupSpeed As Double = -1
    '! Method for calculating measured values based on measured spec values and nameplate values
    Public Sub RunMeasuredCalculations()
        ' Each step has its own Try, so a failure leaves only that one field unchanged. The later
        ' steps still run, using whatever value that field held before.
        Try
            ' A result outside 0..3600 makes the SynchronousSpeed setter throw, and the previous
            ' SynchronousSpeed stays.
            MeasuredValues.SynchronousSpeed = AssetCalculations.CalculateSynchronousSpeed(MeasuredValues.Frequency, NameplateValues.Speed)
        Catch e As Exception
        End Try
        Try
            ' Setting FullLoadShaftOutput also overwrites MeasuredValues.OutputShaftHP with the
            ' result divided by 0.746, so later steps that read OutputShaftHP see that derived
            ' value. This is the only step whose failure ends the method, leaving every later
            ' field as it was.
            MeasuredValues.FullLoadShaftOutput = calcEstimated_FullLoadKWShaftOutput(MeasuredValues.OutputShaftHP)
        Catch e As Exception
            Exit Sub
        End Try
        Try
            MeasuredValues.PercentFullLoad = calcPercentFullLoad(NameplateValues.FullLoadShaftOutput, MeasuredValues.FullLoadShaftOutput)
        Catch e As Exception
        End Try
        Try
            ' Reads the SynchronousSpeed from the first step; if that step failed, the earlier
            ' SynchronousSpeed is used instead.
            MeasuredValues.Speed = AssetCalculations.CalculateEstimatedSlipSpeed(NameplateValues.Speed, MeasuredValues.SynchronousSpeed, _
                                                                                 MeasuredValues.OutputShaftHP, NameplateValues.OutputShaftHP)
        Catch e As Exception
        End Try
        Try
            MeasuredValues.Efficiency = AssetCalculations.CalculateEfficiency(MeasuredValues.Frequency, NameplateValues.Speed, MeasuredValues.Speed, _
                                                                              NameplateValues.Efficiency, NameplateValues.Voltage, _
                                                                              MeasuredValues.Voltage)
        Catch e As Exception
        End Try
        Try
            ' Reads the Efficiency computed just above, so moving this before the efficiency step
            ' would use a stale value.
            MeasuredValues.TotalInputKW = calcKWInput(MeasuredValues.FullLoadShaftOutput, MeasuredValues.Efficiency)
        Catch e As Exception
        End Try
        Try
            ' A result outside -1..1 makes the PowerFactor setter throw, leaving the old
            ' PowerFactor, which the CurrentFLA step then uses.
            MeasuredValues.PowerFactor = AssetCalculations.CalculatePowerFactor(MeasuredValues.Voltage, NameplateValues.Voltage, _
                                                                                NameplateValues.PowerFactor, MeasuredValues.FullLoadShaftOutput, _
                                                                                MeasuredValues.TotalInputKW)
        Catch e As Exception
        End Try
        Try
            MeasuredValues.CurrentFLA = AssetCalculations.CalculateEstimatedCurrentFLA(MeasuredValues.TotalInputKW, MeasuredValues.Voltage, _
                                                                                       MeasuredValues.PowerFactor, NameplateValues.Voltage)
        Catch e As Exception
        End Try
        Try
            MeasuredValues.Torque = AssetCalculations.calcEstimated_Torque(MeasuredValues.OutputShaftHP, MeasuredValues.Speed)
        Catch e As Exception
        End Try

    End Sub
    '! Method for calculating startup data. Unlike the measured calculationss, the startup calculations are able to take into account variations in speed
    '! due to variations in load
    Public Sub RunStartupCalculations(Optional ByVal speed As Double = -1)
        ' Unlike the measured calculations, nothing here is inside a Try. Any exception from a
        ' calculation or a validating setter goes to the caller and leaves MeasuredValues partly
        ' updated.
        MeasuredValues.SynchronousSpeed = AssetCalculations.CalculateSynchronousSpeed(MeasuredValues.Frequency, NameplateValues.Speed)

        ' We will need to check for variable efficiency
        Dim doCalcs As Boolean = True
        ' startupSpeed is -1 until a run with doCalcs completes. On later runs, if
        ' MeasuredValues.Speed no longer equals the speed stored by that run, the speed estimate
        ' is skipped and the current Speed is used for efficiency and output. Clone does not copy
        ' startupSpeed, so a cloned asset starts again at -1.
        If startupSpeed <> -1 And Not startupSpeed = MeasuredValues.Speed Then
            doCalcs = False
        End If

        If doCalcs Then
            ' The ratio is scaled by 100 before being passed on, so a ratio of 0.8 becomes 80.
            Dim percentFullLoad As Double = AssetCalculations.calc_PercentFullLoadAmp(MeasuredValues.CurrentFLA, NameplateValues.CurrentFLA) * 100
            Dim estimatedFullLoadSpeed As Double = AssetCalculations.calc_EstimatedFLASpeed(percentFullLoad, MeasuredValues.SynchronousSpeed, NameplateValues.Speed)
            MeasuredValues.Efficiency = AssetCalculations.CalculateEfficiency(NameplateValues.Frequency, NameplateValues.Speed, estimatedFullLoadSpeed, _
                                                                              NameplateValues.Efficiency, NameplateValues.Voltage, MeasuredValues.Voltage)
            ' Efficiency is passed multiplied by 100, so 0.9 becomes 90. Setting OutputShaftHP
            ' also rewrites FullLoadShaftOutput as OutputShaftHP times 0.746.
            MeasuredValues.OutputShaftHP = AssetCalculations.calc_OutputHP(MeasuredValues.Efficiency * 100F, MeasuredValues.TotalInputKW)
            MeasuredValues.Speed = AssetCalculations.CalculateEstimatedSlipSpeed(NameplateValues.Speed, MeasuredValues.SynchronousSpeed, _
                                                                                   MeasuredValues.OutputShaftHP, NameplateValues.OutputShaftHP)
        End If
        ' Recomputed from the current MeasuredValues.Speed. That is the estimate above when
        ' doCalcs is True, or the unchanged caller value otherwise.
        MeasuredValues.Efficiency = AssetCalculations.CalculateEfficiency(MeasuredValues.Frequency, NameplateValues.Speed, MeasuredValues.Speed, _
                                                                       NameplateValues.Efficiency, NameplateValues.Voltage, MeasuredValues.Voltage)
        MeasuredValues.OutputShaftHP = AssetCalculations.calc_OutputHP(MeasuredValues.Efficiency * 100F, MeasuredValues.TotalInputKW)
        MeasuredValues.PercentFullLoad = AssetCalculations.calcPercentFullLoad(NameplateValues.OutputShaftHP, MeasuredValues.OutputShaftHP)

        If doCalcs Then
            MeasuredValues.Speed = AssetCalculations.CalculateEstimatedSlipSpeed(NameplateValues.Speed, MeasuredValues.SynchronousSpeed, _
                                                                                   MeasuredValues.OutputShaftHP, NameplateValues.OutputShaftHP)
            ' Records the speed this run produced, so the next run can tell whether Speed has been
            ' changed since.
            startupSpeed = MeasuredValues.Speed
            MeasuredValues.Efficiency = AssetCalculations.CalculateEfficiency(MeasuredValues.Frequency, NameplateValues.Speed, MeasuredValues.Speed, _
                                                                              NameplateValues.Efficiency, NameplateValues.Voltage, MeasuredValues.Voltage)
            MeasuredValues.OutputShaftHP = AssetCalculations.calc_OutputHP(MeasuredValues.Efficiency * 100F, MeasuredValues.TotalInputKW)
        End If

        ' Setting FullLoadShaftOutput rewrites OutputShaftHP as the result divided by 0.746, so
        ' the torque on the next line uses that rewritten horsepower.
        MeasuredValues.FullLoadShaftOutput = AssetCalculations.calcEstimated_FullLoadKWShaftOutput(MeasuredValues.OutputShaftHP)
        MeasuredValues.Torque = AssetCalculations.calcEstimated_Torque(MeasuredValues.OutputShaftHP, MeasuredValues.Speed)
    End Sub

    '! Method for running standard calculations for the nameplate values
    Public Sub RunNameplateCalculations()
        ' Steps are isolated as in the measured calculations, but no failure here ends the method
        ' early.
        Try
            ' This assignment also replaces NameplateValues.OutputShaftHP with the result divided
            ' by 0.746, and the torque step below reads that value.
            NameplateValues.FullLoadShaftOutput = calcShaftOutputKW(NameplateValues.OutputShaftHP)
        Catch e As Exception
        End Try
        Try
            NameplateValues.TotalInputKW = calcKWInput(NameplateValues.FullLoadShaftOutput, NameplateValues.Efficiency)
        Catch e As Exception
        End Try
        Try
            NameplateValues.Torque = calcTorque(NameplateValues.OutputShaftHP, NameplateValues.Speed)
        Catch e As Exception
        End Try
        Try
            ' A result outside 0..3600 makes the setter throw, which is caught and leaves the
            ' previous SynchronousSpeed.
            NameplateValues.SynchronousSpeed = AssetCalculations.CalculateSynchronousSpeed(NameplateValues.Frequency, NameplateValues.Speed)
        Catch e As Exception
        End Try
    End Sub

    ''! Section for explicit bubbled methods from AssetCalculations. This is purely an ease-of-use issue and makes
    ''! running calculations on an asset easier.

    Public Function RunOldEfficiencyCalculation() As Double
        ' Returns the result without storing it in either value set. It combines nameplate
        ' voltage, efficiency and speed with measured speed and voltage.
        Return calcEstimated_FullLoadEfficiency(NameplateValues.Voltage, NameplateValues.Efficiency, NameplateValues.Speed, MeasuredValues.Speed, _
                                                MeasuredValues.Voltage)
    End Function

    ''' <summary>
    ''' A new AssetInfo receives the copy from each part's Clone, replacing the instances its field
    ''' initializers created. Exceptions from AssetValues.Clone propagate to the caller.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim assetout As New AssetInfo
        assetout.NameplateIdentification = CType(NameplateIdentification.Clone, NameplateIdentification)
        assetout.NameplateValues = CType(NameplateValues.Clone, AssetValues)
        assetout.MeasuredValues = CType(MeasuredValues.Clone, AssetValues)
        Return assetout
    End Function
End Class
End Namespace

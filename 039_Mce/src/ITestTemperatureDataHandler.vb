' Declares reading a test's current temperature, its measured phase-to-ground and
' phase-1-to-phase-2 values and its setup DataSet, and writing a new base ambient temperature and
' corrected values.
Imports System.Data

Public Interface ITestTemperatureDataHandler

    Function GetCurrentTemperature() As Single
    Function GetMeasuredPhaseToGroundMOhms() As Single
    Function GetMeasuredPhase1ToPhase2Mohms() As Single
    Function GetTestSetupdDs() As DataSet
    Function ContainsPhase1ToPhase2Test() As Boolean
    Function ContainsPhaseToGroundTest() As Boolean
    Sub UpdateBaseAmbientTemperature(newAmbTemp As Single)
    Sub UpdatePhase1ToPhase2CorrectedMohms(mohmsCorrected As Single)
    Sub UpdateResToGroundCorrectedMohms(mohmsCorrected As Single)

End Interface

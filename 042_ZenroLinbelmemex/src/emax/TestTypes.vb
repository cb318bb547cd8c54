Namespace emax
''' <summary>
''' The test types that 019's raw-data readers and formatters branch on (setATDRawDataFromSCVFile,
''' RawDataFormatter, SignalModification). Where 019 passes an id for one of these names, the
''' member carries it, so that the caller reaches its own branch.
''' </summary>
Public Enum TestTypes
    ' EmaxCalculations.CaptureProcessing's diagnostic run passes -1 with no test data and reads back the array
    ' that only the INRUSH branch fills.
    INRUSH = -1
    ' emaxCalculations.TestTypeSetup passes these for its demodulation and rotor evaluation simulations and
    ' as its inrush and eccentricity ids, and formats the raw inrush capture as
    ' eUnbalanceLineVoltage; EmaxCalculations.CaptureProcessingOld tests 13 as the active power test. The power test's
    ' six-value samples (V1, Ia, V2, Ib, V3, Ic) take SignalModification's six-value branch under
    ' UnbalancedVoltage, as the corrections dialog's voltage swaps for test 13 need.
    DEMOD = BelmemexTestTypes.eDemodulation
    ROV = BelmemexTestTypes.eRotorEvaluation
    ACTIVETEST = BelmemexTestTypes.POWER_ACTIVE
    UnbalancedVoltage = BelmemexTestTypes.POWER_ACTIVE
    Startup = BelmemexTestTypes.eInrush
    DynamicEccentricity = BelmemexTestTypes.eEccentricity
    ' Arbitrary ids: the code gives no id for the names below; each keeps a number no test type uses.
    SWEDCIR = 200
    COGGINGTORQUE = 201
    TRANSIENT = 202
    DCSweep = 203
End Enum
End Namespace

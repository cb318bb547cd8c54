Namespace belmemex.mce

''' <summary>
''' The rows of the classic standard test's grid (the AC standard layout that FillOutDataGrid
''' lays out): lead checks 0 to 3, capacitance 4, phase resistances 5 to 7 and their imbalance 8,
''' phase inductances 9 to 11 and their imbalance 12, the lead checks again 13 to 16, resistance to
''' ground 17 (DCResistance, the resistance measured with the HV supply). The average inductance is
''' checked without a row of its own (shown with the imbalance).
''' </summary>
Public Enum ePhases As Integer
    LeadCheck = 0
    CapacitanceLead1ToGround = 4
    Resistance1Lead1_2 = 5
    Resistance1Lead2_3 = 6
    Resistance1Lead3_1 = 7
    Resistance1ImblStatus = 8
    InductanceLead1_2 = 9
    InductanceLead2_3 = 10
    InductanceLead3_1 = 11
    InductanceLIndImblStatus = 12
    AverageInductanceStatus = 0
    Phase1LeadCheck = 13
    Phase2LeadCheck = 14
    Phase3LeadCheck = 15
    LeadCheckLead4 = 16
    DCResistance = 17
End Enum

''' <summary>The tester's "done without error" (1), as the classic standard test compares it.</summary>
Public Enum ReturnStatus As Short
    OK = eCaptureStatus.Complete
End Enum

''' <summary>The same "no error" value under the name the simplified standard test gives it.</summary>
Public Enum eReturnValues As Short
    noErrors = eCaptureStatus.Complete
End Enum

''' <summary>Tester call results as the PI test names them (the values of eCaptureStatus).</summary>
Public Enum MCEExecutionStatus As Short
    STATUS_NOREPLY = eCaptureStatus.NoResponse
    STATUS_NOERROR = eCaptureStatus.Complete
    STATUS_USERCANCELLED = eCaptureStatus.TerminatedByUser
    STATUS_INVALIDARGS = eCaptureStatus.TerminatedByApplication
End Enum

''' <summary>The standard test types by their test_type_id (ZenroLin.BelmemexTestTypes).</summary>
Public Enum StandardTestTypes As Integer
    STATorControlAcStandardTest = ZenroLin.BelmemexTestTypes.AC_STANDARD
    SSSyncStandardTest = ZenroLin.BelmemexTestTypes.SYNCH
    SSDCStandardTest = ZenroLin.BelmemexTestTypes.DC_STANDARD
    TestResistanceBank = ZenroLin.BelmemexTestTypes.BANK_RESISTOR
End Enum

''' <summary>The same ids as the simplified standard test switches on them.</summary>
Public Enum TestTypeEnum As Integer
    ACStandard = ZenroLin.BelmemexTestTypes.AC_STANDARD
    DCStandard = ZenroLin.BelmemexTestTypes.DC_STANDARD
    RBStandard = ZenroLin.BelmemexTestTypes.BANK_RESISTOR
    OLDAutoTest = ZenroLin.BelmemexTestTypes.AUTO
End Enum

''' <summary>The same ids as the classic standard test switches on them.</summary>
Public Enum TestTypes As Integer
    ACStandard = ZenroLin.BelmemexTestTypes.AC_STANDARD
    Synchronous = ZenroLin.BelmemexTestTypes.SYNCH
    DCStandard = ZenroLin.BelmemexTestTypes.DC_STANDARD
    ResistorBank = ZenroLin.BelmemexTestTypes.BANK_RESISTOR
End Enum

''' <summary>The test kind handed to the tester's DeEnergizedCheck (0 the standard test).</summary>
Public Enum TestType As Short
    StandardTest = 0
End Enum

''' <summary>A reading the user skipped: stored as the data status "user cancelled" (1).</summary>
Public Enum eDataValidity As Integer
    UserSkipped = DataStatus.UserCancelledTest
End Enum

''' <summary>A lead-check (LC) status: 0 complete, as DataLCStatus.</summary>
Public Enum eLeadCheckStatus As Integer
    Normal = DataLCStatus.Complete
End Enum

''' <summary>The same lead-check status as the simplified standard test names it.</summary>
Public Enum LeadCheckStatus As Integer
    Pass = DataLCStatus.Complete
End Enum

''' <summary>The tester's quality and lead-check names of the older MCE console. eQualGood is a reading's good data
''' status (0, as CheckValue leaves it when no over-range limit is met), which UpdateLCStatus compares the readings' statuses with.</summary>
Public Class LCMCE
    Public Enum eDataQuality As Short
        eQualGood = Global.Mce.belmemex.mce.DataStatus.CompletedTest
    End Enum
    Public Enum eLCStatus As Integer
        eLCOK = DataLCStatus.Complete
        eLCQuestionable = DataLCStatus.Incomplete
    End Enum
End Class

''' <summary>The kind of number a chart text box accepts (the Charting component's numbers-only filter).</summary>
Public Enum NumericValueType As Integer
    number_integer = 0
    number_decimals = 1
End Enum

''' <summary>Who a notification comes from.</summary>
Public Enum MceNotifyType As Integer
    Mce = 1
End Enum

''' <summary>What the classic standard test offers to save when it closes (its _whatToSave flags).</summary>
Public Enum DATA_TO_SAVE As Integer
    Settings = 0
    StandardTest = 1
    PolarizationIndex = 2
End Enum

''' <summary>
''' Readings that are no reading: what ReadResistance gives when the tester could not be read
''' (the tester's -9999) and the fixed resistance a practice test shows (MΩ).
''' </summary>
Public Enum einvalidReadingNumber As Integer
    einvalidRead = -9999
    PracticeModeResValue = 2000
End Enum

''' <summary>
''' The data status values the standard test writes in place of a reading (DataStatus): stopped by
''' the user 1, not done 3, the machine warning 4 (the value DataStatus leaves free) and tripped 5.
''' </summary>
Friend Module MceDataStatusValues
    Public Const DATAQUALITYSTOPPED As Integer = DataStatus.UserCancelledTest
    Public Const DATAQUALITYNOTDONE As Integer = DataStatus.NotTested
    Public Const MACHINEWARNING As Integer = 4
    Public Const MACHINETRIPPED As Integer = DataStatus.Tripped
End Module

End Namespace

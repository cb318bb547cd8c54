Namespace emax
''' <summary>
''' Values run from 0, so an unset status reads DataValid.
''' </summary>
Public Enum LCStatus
    DataValid
    NotApplicable
    NotCalculated
    NotTested
    ToBeDetermined
    Tripped
End Enum
End Namespace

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
    ' OK is valid data.
    OK = DataValid
    Bad_No_Speed = 6
End Enum
End Namespace

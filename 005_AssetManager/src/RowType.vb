''' <summary>
''' Tags each row with one of seven kinds; HeaderInfo is zero.
''' </summary>
Public Enum RowType
    HeaderInfo
    test_event
    test_scalar
    alarm_reg
    baseline
    blank
    demodblank
End Enum

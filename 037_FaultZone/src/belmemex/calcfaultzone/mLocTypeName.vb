' Lists the measurement location types used by the fault zone calculation. Each member has its own
' explicit numeric code, so the meaning lies in the numbers, not in the order of the members.
Namespace belmemex.calcfaultzone
Public Enum mLocTypeName
    INDUCTIVE_IMBALANCE = 3
    RESISTIVE_IMBALANCE = 4
    RTG = 15
    CURRENT_IMBALANCE = 19
    RESISTANCE_PHPH = 29
    FP_AMPLITUDE = 30
    HVF = 33
    INDUCTANCE_PHPH = 38
    CORRECTED_RESISTANCE = 46
    PEAK_ONE = 48
    PI = 56
    IMP_IMBALANCE = 59
    VOLTAGE_IMBALANCE = 82
    CTG = 88
    RIC_ECCENTRICITY = 114
    CURRENT_THD = 123
    PEAK_TWO = 133
    PEAK_THREE = 134
    VOLTAGE_FUNDS_RMS = 156
    VOLTAGE_THD = 158
    PEAK_FOUR = 166
    DIFFERENTIAL_CURRENT = 171
End Enum
End Namespace

' Units an interval is counted in: minute, hour, day or week.
Namespace belmemex.assetmanager
Public Enum INTERVALTYPE
    Minute
    Hour
    Day
    Week
End Enum
End Namespace

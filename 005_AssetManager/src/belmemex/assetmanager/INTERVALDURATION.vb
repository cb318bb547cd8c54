' Interval lengths offered: one hour, one day, five days, one week.
Namespace belmemex.assetmanager
Public Enum INTERVALDURATION
    OneHour
    OneDay
    FiveDay
    OneWeek
End Enum
End Namespace

' Plain holder for time-zone and date/time format choices, each kept as a string.
Namespace belmemex.ui
Public Class NewRegionSettings

    Public isSystemTimeZone As String
    Public UserDefinedTimeZone As String
    Public isSystemDateTimeFormat As String
    Public UserDefinedDateFormat As String
    Public UserDefinedTimeFormat As String

End Class
End Namespace

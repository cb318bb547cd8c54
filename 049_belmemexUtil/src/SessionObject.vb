Namespace belmemex.util

    ''' <summary>
    ''' A session's display choices as BelmemexTimeZoneInformation.Init takes them: its time zone and its date and time
    ''' patterns (the computer's own until chosen).
    ''' </summary>
    Public Class SessionObject
        Public TimeZone As New selection.TimeZone
        Public DateTimeFormat As New selection.DateTimeFormat
    End Class

End Namespace

Namespace belmemex.util

    ''' <summary>Which of the agent's date patterns (selection.DateTimeFormat.DatePattern, "|"-separated in the preferences) a caller takes.</summary>
    Public Class belmemexDateTimeFormat
        Public Enum dateTimeType
            DISPLAY_TYPE = 0
            PARSE_TYPE_1 = 1
            PARSE_TYPE_2 = 2
        End Enum
    End Class

End Namespace

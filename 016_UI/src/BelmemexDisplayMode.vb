''' <summary>
''' Lists the two display modes, Analyst and Tester, as enum values.
''' </summary>
Public Enum BelmemexDisplayMode
    Analyst
    Tester
End Enum

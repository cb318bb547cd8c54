''' <summary>
''' Two enumerations whose members number from zero, so identification is 2 and message is 4.
''' </summary>
Public Enum numCharType
    numerical
    character
    identification
End Enum

Public Enum textFieldType
    test
    nameplate
    agent
    test_date
    message
End Enum

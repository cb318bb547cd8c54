Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>Which of an asset's tests a report object shows.</summary>
    Public Enum belmemexTestEventType
        current = 0
        baseline = 1
        static_test = 2
    End Enum

    ''' <summary>The kind of test object a report slot holds.</summary>
    Public Enum belmemexTestObject
        chart = 0
        spread = 1
        multi_test_chart = 2
    End Enum


End Namespace

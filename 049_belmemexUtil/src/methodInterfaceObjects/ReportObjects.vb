Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>Which of an asset's tests a report object shows (the report designer's date entries: 0 Baseline Test, 1 Last Test Taken, 2 a test's date).</summary>
    Public Enum belmemexTestEventType
        baseline = 0
        current = 1
        static_test = 2
    End Enum

    ''' <summary>The kind of test object a report slot holds (the report designer's types: 1 Graph, 2 Test History, 3 Power Results).</summary>
    Public Enum belmemexTestObject
        chart = 1
        spread = 2
        multi_test_chart = 3
    End Enum


End Namespace

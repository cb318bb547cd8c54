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

    ''' <summary>What a technology component returns for "getchartforreport": the chart or grid and its state.</summary>
    Public Class ChartReportReturnObject
        Public Property TechClassID As String = ""
        Public Property ReturnObject As Object
        Public Property ReturnDataSet As DataSet
        Public Property HasReturnMessage As Boolean

        ''' <summary>"1" when the object returned is a grid (FarPoint spread), "0" for a chart.</summary>
        Public Function getReturnObjectID() As String
            If ReturnObject IsNot Nothing AndAlso ReturnObject.GetType().Name = "FpSpread" Then Return "1"
            Return "0"
        End Function
    End Class

End Namespace

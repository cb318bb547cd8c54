Namespace belmemex.util

    ''' <summary>Names of technology components as the licence's componentName column gives them.</summary>
    Public NotInheritable Class ComponentName
        Public Const eScanPower As String = "eScanPower"
        Public Const eScanLvps As String = "eScanLvps"
    End Class

End Namespace

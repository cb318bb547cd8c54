' Holds display settings for a historian chart: colours, aggregate choice, text scale, y-axis
' locking, and whether and how warning and alert limit lines are drawn above and below. Defaults
' come from the field initialisers.
Namespace belmemex.assetmanager


Public Class clsCustomHistorian
    Public LineColor As String
    Public CusorLineColor As String
    Public AggregateFunction As Integer = 0
    Public ShowAlarmLines As Boolean = True
    Public TextScale As Double = 1
    Public ShowWarningAbove As Boolean = True
    Public ShowWarningBelow As Boolean = True
    Public ShowAlertAbove As Boolean = True
    Public ShowAlertBelow As Boolean = True
    ''' <summary>
    ''' Colours are kept as hex strings and styles as style names; nothing here parses them.
    ''' </summary>
    Public WarningLineColor As String = "#DEC000"
    Public WarningLineThickness As Single = 2
    Public WarningLineStyle As String = "DenselyDashed"
    Public AlertLineColor As String = "#DC143C"
    Public AlertLineThickness As Single = 2.2F
    Public AlertLineStyle As String = "Solid"
    Public LockYAxisToZero As Boolean = False

End Class
End Namespace

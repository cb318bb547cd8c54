Namespace belmemex.costanalysis

''' <summary>A value outside the range a motor or energy value allows (AssetValues, EnergyProfile setters).</summary>
Public Class OutOfRangeException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

End Namespace

''' <summary>
''' Plain data holder grouping string fields; it has no behavior of its own.
''' </summary>
Public Class NodeTagData
    ''' <summary>
    ''' The Boolean False is stored as the string "False".
    ''' </summary>
    Public loaded As String = False
    Public nodeType As String
    Public TestName As String
    Public interfacename As String
    Public Title As String
    Public ButtonName As String

End Class

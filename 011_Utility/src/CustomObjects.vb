''' <summary>
''' Field-only data classes; AutoConfigWebApiModel groups an AutoConfig payload with an APIMessage
''' code and text, as a deserialization target.
''' </summary>
Public Class CustomObjects

End Class

Public Class APIMessage
    Public MessageCode As Integer
    Public MessageText As String
End Class
Public Class AutoConfig
    Public Configurations As Byte()
    Public EACSetup As Boolean
    Public EntId As Integer
    Public GMTLastUpdate As String
End Class
Public Class AutoConfigWebApiModel
    Public autoConfig As AutoConfig
    Public APIMessage As APIMessage
End Class

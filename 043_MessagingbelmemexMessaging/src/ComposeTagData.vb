''' <summary>
''' Plain holder for two public string fields, with no behavior or validation.
''' </summary>
Public Class ComposeTagData
  Public msg_type_id As String
  Public msg_type_id_name As String
End Class

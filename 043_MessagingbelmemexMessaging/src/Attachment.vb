''' <summary>A file attached to a message: its base name and its data as Base64 text (Messaging.attach).</summary>
Public Class Attachment
    Public Name As String
    Public Data As String
End Class

''' <summary>
''' Declares a public class with no members, state or behavior of its own.
''' </summary>
Public Class FormTestStatus

End Class

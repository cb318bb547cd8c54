' Pairs a component's location, caption and name with an untyped Object reference.
Namespace belmemex.accountmanager
Public Class ComponentRefAttributes
    Property ServiceLocation As String
    Property caption As String
    Property componentName As String
    Property ref As Object

End Class
End Namespace

' Bundles a component's caption, name, service location and an untyped reference.
Namespace belmemex.ui
Public Class ComponentRefAttributes
    Public caption As String
    Public componentName As String
    Public ref As Object
    Public ServiceLocation As String
End Class
End Namespace

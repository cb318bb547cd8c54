Namespace belmemex.util

    ''' <summary>A list or combo box entry: the text shown and the value behind it.</summary>
    Public Class GuiItem
        Public Property Text As String = ""
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal tag As Object)
            Me.Text = text
            Me.Tag = tag
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace

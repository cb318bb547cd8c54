Namespace belmemex.util

    ''' <summary>What a simplified control panel button shows: its icon and tool tip.</summary>
    Public Class SimplifiedButtonTag
        Public Property SelectedIcon As SimplifiedIconSelection
        Public Property ToolTipText As String = ""
        Public Property Image As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal tool_tip_text As String, ByVal selected_icon As SimplifiedIconSelection, Optional ByVal image As Object = Nothing)
            ToolTipText = tool_tip_text
            SelectedIcon = selected_icon
            Me.Image = image
        End Sub
    End Class

End Namespace

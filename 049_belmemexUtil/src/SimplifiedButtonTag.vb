Namespace belmemex.util

    ''' <summary>What a simplified control panel button shows: its icon and tool tip.</summary>
    Public Class SimplifiedButtonTag
        Public Property SelectedIcon As SimplifiedIconSelection
        Public Property ToolTipText As String = ""
        Public Property Image As Object
        ''' <summary>What the button acts on (for example the technology a test button starts).</summary>
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal tool_tip_text As String, ByVal selected_icon As SimplifiedIconSelection, Optional ByVal tag As Object = Nothing)
            ToolTipText = tool_tip_text
            SelectedIcon = selected_icon
            Me.Tag = tag
        End Sub
    End Class

End Namespace

' Holds a visible flag and an enabled flag for each of six simplified control panel buttons, each
' button in its own ButtonState object. The constructor gives every flag of every button the same
' starting value. After that, callers change a button through its property, either by setting
' Visible and Enabled one at a time or by setting both at once with SetValues.
Namespace belmemex.util

    ''' <summary>Visible and enabled state of each button of the simplified control panel.</summary>
    Public Class SimpleControlPanelButtonsState

        Public Class ButtonState
            Public Property Visible As Boolean
            Public Property Enabled As Boolean

            Public Sub New(ByVal initial As Boolean)
                Visible = initial
                Enabled = initial
            End Sub

            Public Sub SetValues(ByVal is_visible As Boolean, ByVal is_enabled As Boolean)
                Visible = is_visible
                Enabled = is_enabled
            End Sub
        End Class

        ''' <summary>
        ''' These properties are read-only, so the ButtonState objects set in the constructor are
        ''' never replaced and only their flags change. A caller holding one sees every later
        ''' change.
        ''' </summary>
        Public ReadOnly Property ComposeNote As ButtonState
        Public ReadOnly Property GoBack As ButtonState
        Public ReadOnly Property TestSelection As ButtonState
        Public ReadOnly Property FaultZone As ButtonState
        Public ReadOnly Property TestHistory As ButtonState
        Public ReadOnly Property MessageCenter As ButtonState

        ''' <param name="initial">The visible and enabled state every button starts with.</param>
        Public Sub New(ByVal initial As Boolean)
            ComposeNote = New ButtonState(initial)
            GoBack = New ButtonState(initial)
            TestSelection = New ButtonState(initial)
            FaultZone = New ButtonState(initial)
            TestHistory = New ButtonState(initial)
            MessageCenter = New ButtonState(initial)
        End Sub

    End Class

End Namespace

Imports belmemex.util

Namespace belmemex.ui.login
    ''' <summary>
    ''' Describes one login mode by its display name, window height and AppMode value.
    ''' </summary>
    Public Interface IAppModeLogin

        ReadOnly Property AppModeName() As String

        ReadOnly Property WindowHeight() As Integer

        ReadOnly Property AppMode() As AppMode

    End Interface
End Namespace

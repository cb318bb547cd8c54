' Contract for one app mode's login: it reports its mode and window height, prepares a
' LoginDialog, and performs the login, returning whether it succeeded.
Imports belmemex.util

Namespace belmemex.ui.login
    Public Interface IAppModeLogin

        ReadOnly Property AppModeName() As String

        ReadOnly Property WindowHeight() As Integer

        ReadOnly Property AppMode() As AppMode

        ''' <summary>
        ''' The dialog is passed ByRef, so an implementation may replace the caller's reference
        ''' rather than only changing the form.
        ''' </summary>
        Sub InitializeGui(ByRef login_form As LoginDialog)

        Function Login(ByRef login_form As LoginDialog) As Boolean

    End Interface
End Namespace

' Login strategy for the field tester network mode. It hides the site, display mode and analyst
' fields, and Login succeeds whenever the network can be reached.
Imports belmemex.util

Namespace belmemex.ui.login
Public Class FieldTesterNetworkModeLogin
    Implements IAppModeLogin

    Public ReadOnly Property AppModeName() As String Implements IAppModeLogin.AppModeName
        Get
            Return MultiLang.Translate("Field Tester Network")
        End Get
    End Property

    Public ReadOnly Property WindowHeight() As Integer Implements belmemex.ui.login.IAppModeLogin.WindowHeight
        Get
            ' This is the same height as the network desktop mode.
            Return 300
        End Get
    End Property

    Public Sub InitializeGui(ByRef login_form As LoginDialog) Implements IAppModeLogin.InitializeGui
        login_form.DisplayLoginName(True)
        login_form.DisplaySite(False)
        login_form.DisplayServer(True)
        login_form.DisplayLoginMode(True)
        login_form.DisplayLanguageSelection(True)
        login_form.DisplayDisplayMode(False)
        login_form.DisplayAnalystMode(False)

        login_form.tboxPassword.Select()
    End Sub

    Public Function Login(ByRef login_form As LoginDialog) As Boolean Implements IAppModeLogin.Login
        Dim can_login As Boolean = False
        can_login = login_form.CanConnectToNetwork()

        If can_login Then
            login_form.SetConnectionToNetwork()
        End If
        ' This runs whether or not the network connection succeeded, so a failed login can still
        ' set up the sync connection.
        If login_form.isFTLocalDBAttached(False) Then '// Because after Network Login we may need Local DB for Sync
            login_form.SetupDataSyncConnection()
        End If

        ' The result depends only on network reachability; an unattached local database does not
        ' block the login.
        Return can_login

    End Function

    Public ReadOnly Property AppMode() As AppMode Implements belmemex.ui.login.IAppModeLogin.AppMode
        Get
            Return AppMode.FieldTesterNetwork
        End Get
    End Property
End Class
End Namespace
